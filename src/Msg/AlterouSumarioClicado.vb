' Bus message carrying the full context of a clicked sumario: date, integer id pairs, offer,
' discipline and teacher keys, start and end times, an access configuration, the sumario id and
' several flags. Four constructors form a chain in which each shorter overload forwards to the
' longest one. Missing arguments are filled with False for TemNovoLimite, False for read-only mode
' and 0 for FK_HorarioAlunosDisciplinaProfessor. Only the longest constructor fills the backing
' fields, so nearly every value is fixed at construction and exposed through read-only properties.
' ModoLeitura and FK_HorarioAlunosDisciplinaProfessor are the exceptions and can still be changed
' afterwards.
Imports InovarMais.Core.Bus

Namespace Msg

    Public Class AlterouSumarioClicado
        Inherits InovarMais.Core.Bus.MessageBase
        ''' <summary>
        ''' Shortest overload, which forwards with TemNovoLimite False, read-only mode False and
        ''' horario key 0. Example: a call with idSumario 7 yields PK_Sumario 7, TemNovoLimite
        ''' False, ModoLeitura False and FK_HorarioAlunosDisciplinaProfessor 0.
        ''' </summary>
        Public Sub New(Source As String, diaFalta As Date, aulaConjunta As Boolean, disciplinaDoProf As Boolean, idsOfertaTurnoIDTurma As List(Of Tuple(Of Integer, Integer)), pkOfertaTurno As Integer, pkDisciplina As Integer, pkProf As Integer, sumarioIntegrado As Boolean, horainicio As String, horatermo As String, fromSchedule As Boolean, fkMatrizModuloVocacional As Integer, confP As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso, idSumario As Integer)
            Me.New(Source, diaFalta, aulaConjunta, disciplinaDoProf, idsOfertaTurnoIDTurma, pkOfertaTurno, pkDisciplina, pkProf, sumarioIntegrado, horainicio, horatermo, fromSchedule, fkMatrizModuloVocacional, confP, idSumario, False, False, 0)
        End Sub
        ''' <summary>
        ''' Adds TemNovoLimite; read-only mode still defaults to False and the horario key to 0.
        ''' </summary>
        Public Sub New(Source As String, diaFalta As Date, aulaConjunta As Boolean, disciplinaDoProf As Boolean, idsOfertaTurnoIDTurma As List(Of Tuple(Of Integer, Integer)), pkOfertaTurno As Integer, pkDisciplina As Integer, pkProf As Integer, sumarioIntegrado As Boolean, horainicio As String, horatermo As String, fromSchedule As Boolean, fkMatrizModuloVocacional As Integer, confP As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso, idSumario As Integer, TemNovoLimite As Boolean)
            Me.New(Source, diaFalta, aulaConjunta, disciplinaDoProf, idsOfertaTurnoIDTurma, pkOfertaTurno, pkDisciplina, pkProf, sumarioIntegrado, horainicio, horatermo, fromSchedule, fkMatrizModuloVocacional, confP, idSumario, TemNovoLimite, False, 0)
        End Sub
        ''' <summary>
        ''' Adds isReadOnlyMode; only the horario key still defaults, to 0.
        ''' </summary>
        Public Sub New(Source As String, diaFalta As Date, aulaConjunta As Boolean, disciplinaDoProf As Boolean, idsOfertaTurnoIDTurma As List(Of Tuple(Of Integer, Integer)), pkOfertaTurno As Integer, pkDisciplina As Integer, pkProf As Integer, sumarioIntegrado As Boolean, horainicio As String, horatermo As String, fromSchedule As Boolean, fkMatrizModuloVocacional As Integer, confP As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso, idSumario As Integer, TemNovoLimite As Boolean, isReadOnlyMode As Boolean)
            Me.New(Source, diaFalta, aulaConjunta, disciplinaDoProf, idsOfertaTurnoIDTurma, pkOfertaTurno, pkDisciplina, pkProf, sumarioIntegrado, horainicio, horatermo, fromSchedule, fkMatrizModuloVocacional, confP, idSumario, TemNovoLimite, isReadOnlyMode, 0)
        End Sub
        ''' <summary>
        ''' Target of the whole chain, so a new field must be set here and passed through by each
        ''' shorter overload, or it keeps its type default.
        ''' </summary>
        Public Sub New(Source As String, diaFalta As Date, aulaConjunta As Boolean, disciplinaDoProf As Boolean, idsOfertaTurnoIDTurma As List(Of Tuple(Of Integer, Integer)), pkOfertaTurno As Integer, pkDisciplina As Integer, pkProf As Integer, sumarioIntegrado As Boolean, horainicio As String, horatermo As String, fromSchedule As Boolean, fkMatrizModuloVocacional As Integer, confP As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso, idSumario As Integer, TemNovoLimite As Boolean, isReadOnlyMode As Boolean, fkHorarioAlunosDisciplinaProfessor As Integer)
            MyBase.New(Source)
            ' Several parameters share names with read-only properties, and VB names ignore case,
            ' so inside this constructor those names mean the parameters. The values are therefore
            ' written straight to the backing fields, which is also the only way to set a
            ' read-only property.
            _DataFalta = diaFalta
            _AulaConjunta = aulaConjunta
            _DisciplinaProf = disciplinaDoProf
            ' Stores the caller's list reference without copying, so changes the sender later
            ' makes to that list are seen by handlers; a Nothing argument stays Nothing.
            _IDsOfertaTurnoEIdsTurma = idsOfertaTurnoIDTurma
            _PK_OfertaTurno = pkOfertaTurno
            _PK_Disciplina = pkDisciplina
            _PK_Professor = pkProf
            _SumarioIntegrado = sumarioIntegrado
            _HoraInicio = horainicio
            _HoraTermo = horatermo
            _FromSchedule = fromSchedule
            _FK_MatrizModuloVocacional = fkMatrizModuloVocacional
            _ConfP = confP
            _PK_Sumario = idSumario
            ' The right-hand TemNovoLimite is the parameter, not the property of the same name.
            _temNovoLimite = TemNovoLimite
            ' These two go through their public setters because, unlike the others, they are
            ' writable properties.
            Me.ModoLeitura = isReadOnlyMode
            Me.FK_HorarioAlunosDisciplinaProfessor = fkHorarioAlunosDisciplinaProfessor
        End Sub

        ''' <summary>
        ''' Set to 0 by the three shorter constructors; handlers may overwrite it after
        ''' construction.
        ''' </summary>
        Private _FK_HorarioAlunosDisciplinaProfessor As Integer
        Public Property FK_HorarioAlunosDisciplinaProfessor() As Integer
            Get
                Return _FK_HorarioAlunosDisciplinaProfessor
            End Get
            Set(ByVal value As Integer)
                _FK_HorarioAlunosDisciplinaProfessor = value
            End Set
        End Property
        ''' <summary>
        ''' False unless the caller used one of the two longest constructors.
        ''' </summary>
        Private _ModoLeitura As Boolean
        Public Property ModoLeitura() As Boolean
            Get
                Return _ModoLeitura
            End Get
            Set(ByVal value As Boolean)
                _ModoLeitura = value
            End Set
        End Property

        Private _DataFalta As Date
        Private _AulaConjunta As Boolean
        Private _DisciplinaProf As Boolean
        ''' <summary>
        ''' Pairs of integer ids kept exactly as the sender built them; no ordering or duplicate
        ''' check is made here.
        ''' </summary>
        Private _IDsOfertaTurnoEIdsTurma As List(Of Tuple(Of Integer, Integer))
        Private _PK_OfertaTurno As Integer
        Private _PK_Disciplina As Integer
        Private _PK_Sumario As Integer
        Private _PK_Professor As Integer
        Private _SumarioIntegrado As Boolean
        ''' <summary>
        ''' Start and end times are kept as strings with no parsing or validation, so sender and
        ''' handlers must agree on their format.
        ''' </summary>
        Private _HoraInicio As String
        Private _HoraTermo As String
        Private _FromSchedule As Boolean
        Private _FK_MatrizModuloVocacional As Integer
        Private _ConfP As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso
        Private _temNovoLimite As Boolean
        Public ReadOnly Property DataFalta() As Date
            Get
                Return _DataFalta
            End Get
        End Property
        Public ReadOnly Property AulaConjunta() As Boolean
            Get
                Return _AulaConjunta
            End Get
        End Property
        Public ReadOnly Property DisciplinaProf() As Boolean
            Get
                Return _DisciplinaProf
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
        Public ReadOnly Property SumarioIntegrado() As Boolean
            Get
                Return _SumarioIntegrado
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
        Public ReadOnly Property FromSchedule() As Boolean
            Get
                Return _FromSchedule
            End Get
        End Property
        Public ReadOnly Property PK_Sumario() As Integer
            Get
                Return _PK_Sumario
            End Get
        End Property
        Public ReadOnly Property FK_MatrizModuloVocacional() As Integer
            Get
                Return _FK_MatrizModuloVocacional
            End Get
        End Property
        Public ReadOnly Property Confp() As InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso
            Get
                Return _ConfP
            End Get
        End Property
        ''' <summary>
        ''' False unless given through one of the three longest constructors.
        ''' </summary>
        Public ReadOnly Property TemNovoLimite() As Boolean
            Get
                Return _temNovoLimite
            End Get
        End Property
    End Class
End Namespace
