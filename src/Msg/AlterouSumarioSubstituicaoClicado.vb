' Bus message carrying the context of a substitution sumario click: date, id pairs, offer,
' discipline and teacher keys, joint-class flag, times, access configuration and sumario id. A
' single constructor fills everything. All values are read-only except sumarioIntegrado, which has
' a public setter and is set through it during construction.
Imports InovarMais.Core.Bus

Namespace Msg

    Public Class AlterouSumarioSubstituicaoClicado
        Inherits InovarMais.Core.Bus.MessageBase

        ''' <summary>
        ''' Backing field for sumarioIntegrado; Dim at class level makes it Private.
        ''' </summary>
        Dim _sumarioIntegrado As Boolean

        Public Sub New(Source As String, diaFalta As Date, idsOfertaTurnoIDTurma As List(Of Tuple(Of Integer, Integer)), pkOfertaTurno As Integer, pkDisciplina As Integer, pkProf As Integer, aulaconjunta As Boolean, horainicio As String, horatermo As String, confp As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso,
                       idSumario As Integer, isSumarioIntegrado As Boolean)
            MyBase.New(Source)
            ' Goes through the property setter, since sumarioIntegrado is writable. The remaining
            ' values go straight to fields because their properties are read-only, and several
            ' parameters (aulaconjunta, horainicio, confp) hide them by case-insensitive name.
            sumarioIntegrado = isSumarioIntegrado
            _DataFalta = diaFalta
            ' Keeps the sender's list reference without copying, so the sender and handlers share
            ' the same list.
            _IDsOfertaTurnoEIdsTurma = idsOfertaTurnoIDTurma
            _PK_OfertaTurno = pkOfertaTurno
            _PK_Disciplina = pkDisciplina
            _PK_Professor = pkProf
            _AulaConjunta = aulaconjunta
            _HoraInicio = horainicio
            _HoraTermo = horatermo
            ' Here confp is the parameter, which hides the Confp property inside this constructor.
            _Confp = confp
            _PK_Sumario = idSumario
        End Sub

        Private _DataFalta As Date
        Private _IDsOfertaTurnoEIdsTurma As List(Of Tuple(Of Integer, Integer))
        Private _PK_OfertaTurno As Integer
        Private _PK_Disciplina As Integer
        Private _PK_Professor As Integer
        Private _PK_Sumario As Integer
        Private _AulaConjunta As Boolean
        Private _HoraInicio As String
        Private _HoraTermo As String
        Private _Confp As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso

        ''' <summary>
        ''' Only writable value of this message, so a handler can change it after the message is
        ''' built.
        ''' </summary>
        Public Property sumarioIntegrado() As Boolean
            Get
                Return _sumarioIntegrado
            End Get
            Set(ByVal value As Boolean)
                _sumarioIntegrado = value
            End Set
        End Property

        Public ReadOnly Property DataFalta() As Date
            Get
                Return _DataFalta
            End Get
        End Property

        Public ReadOnly Property IDsOfertaTurnoEIdsTurma() As List(Of Tuple(Of Integer, Integer))
            Get
                Return _IDsOfertaTurnoEIdsTurma
            End Get
        End Property

        Public ReadOnly Property PK_OfertaTurno() As Integer
            Get
                Return _PK_OfertaTurno
            End Get
        End Property

        Public ReadOnly Property PK_Disciplina() As Integer
            Get
                Return _PK_Disciplina
            End Get
        End Property

        Public ReadOnly Property PK_Professor() As Integer
            Get
                Return _PK_Professor
            End Get
        End Property

        Public ReadOnly Property AulaConjunta() As Boolean
            Get
                Return _AulaConjunta
            End Get
        End Property

        Public ReadOnly Property HoraInicio() As String
            Get
                Return _HoraInicio
            End Get
        End Property

        Public ReadOnly Property HoraTermo() As String
            Get
                Return _HoraTermo
            End Get
        End Property

        Public ReadOnly Property PK_Sumario() As Integer
            Get
                Return _PK_Sumario
            End Get
        End Property

        Public ReadOnly Property Confp() As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso
            Get
                Return _Confp
            End Get
        End Property

    End Class
End Namespace
