' Message types built on MessageBase from the InovarMais bus library, each passing a source string
' to its base constructor. AlterouApoioNoMenuInicial carries the identifiers and labels of one
' subject enrolment line, fixed at construction and exposed read-only.
' AlterouAtividadeNaoLetivaNoMenuInicial carries lists of absences and, optionally, presences for
' non-teaching activities, held in settable properties.
Imports InovarMais.Core.Bus

Namespace Msg
    ''' <summary>
    ''' Immutable after construction: every field is set once in the constructor and only getters
    ''' are exposed, so subscribers cannot alter the values they receive.
    ''' </summary>
    Public Class AlterouApoioNoMenuInicial
        Inherits MessageBase
        Private _PK_Disciplina As Integer
        Private _Disciplina As String
        Private _PK_Matricula As Integer
        Private _PK_LinhaMatricula As Integer
        Private _DisciplinaDoProf As Boolean
        Private _Aluno As String
        Private _PK_Ano As Integer
        Private _FK_GrupoOpcaoDisciplinar As Integer
        Private _PK_Turma As Integer
        Private _FK_SituacaoDaMatricula As Integer
        Private _PK_Professor As Integer
        Private _PK_Aluno As Integer
        Private _Grupo As String

        ''' <summary>
        ''' Arguments are positional and mostly Integer, so swapped identifiers still compile. Note
        ''' that idProfessor and idAluno fill PK_Professor and PK_Aluno, and that grupo comes before
        ''' idAluno at the end of the list.
        ''' </summary>
        Public Sub New(ByVal source As String, ByVal pkDisciplina As Integer, ByVal disciplina As String, ByVal pkMatricula As Integer, ByVal pkLinhaMatricula As Integer, ByVal aluno As String, ByVal disciplinaDoProf As Boolean, ByVal pkAno As Integer, ByVal fkGrupoOpcaoDisciplinar As Integer, ByVal pkTurma As Integer, ByVal fkSituacaoDaMatricula As Integer, ByVal idProfessor As Integer, ByVal grupo As String, ByVal idAluno As Integer)
            MyBase.New(source)
            Me._PK_Disciplina = pkDisciplina
            Me._Disciplina = disciplina
            Me._PK_Matricula = pkMatricula
            Me._PK_LinhaMatricula = pkLinhaMatricula
            Me._Aluno = aluno
            Me._DisciplinaDoProf = disciplinaDoProf
            Me._PK_Ano = pkAno
            Me._FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me._PK_Turma = pkTurma
            Me._FK_SituacaoDaMatricula = fkSituacaoDaMatricula
            Me._Grupo = grupo
            _PK_Professor = idProfessor
            _PK_Aluno = idAluno
        End Sub
        Public ReadOnly Property PK_Aluno As Integer
            Get
                Return _PK_Aluno
            End Get
        End Property
        Public ReadOnly Property PK_Professor As Integer
            Get
                Return _PK_Professor
            End Get
        End Property
        Public ReadOnly Property Grupo As String
            Get
                Return _Grupo
            End Get
        End Property
        Public ReadOnly Property PK_Disciplina() As Integer
            Get
                Return Me._PK_Disciplina
            End Get
        End Property
        Public ReadOnly Property Disciplina() As String
            Get
                Return Me._Disciplina
            End Get
        End Property
        Public ReadOnly Property PK_Matricula() As Integer
            Get
                Return Me._PK_Matricula
            End Get
        End Property
        Public ReadOnly Property PK_LinhaMatricula() As Integer
            Get
                Return Me._PK_LinhaMatricula
            End Get
        End Property
        Public ReadOnly Property Aluno() As String
            Get
                Return Me._Aluno
            End Get
        End Property
        Public ReadOnly Property DisciplinaDoProf() As Boolean
            Get
                Return Me._DisciplinaDoProf
            End Get
        End Property
        Public ReadOnly Property PK_Ano() As Integer
            Get
                Return Me._PK_Ano
            End Get
        End Property
        Public ReadOnly Property FK_GrupoOpcaoDisciplinar() As Integer
            Get
                Return Me._FK_GrupoOpcaoDisciplinar
            End Get
        End Property
        Public ReadOnly Property PK_Turma() As Integer
            Get
                Return Me._PK_Turma
            End Get
        End Property
        Public ReadOnly Property FK_SituacaoDaMatricula() As Integer
            Get
                Return Me._FK_SituacaoDaMatricula
            End Get
        End Property
    End Class


    Public Class AlterouAtividadeNaoLetivaNoMenuInicial
        Inherits MessageBase
        ''' <summary>
        ''' lPresencas may be omitted, in which case the property is Nothing, so subscribers must
        ''' check it before iterating; lFaltas has no default and is stored as passed, including
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal source As String, ByVal lFaltas As List(Of InovarServices.AtividadesNaoLetivas.Falta), Optional ByVal lPresencas As List(Of InovarServices.AtividadesNaoLetivas.Presenca) = Nothing)
            MyBase.New(source)
            ' The lists are stored by reference, not copied, so later changes the sender makes to
            ' the same List objects are visible through this message.
            Me.lFaltas = lFaltas
            Me.lPresencas = lPresencas
        End Sub

        Private _lPresencas As List(Of InovarServices.AtividadesNaoLetivas.Presenca)
        ''' <summary>
        ''' Settable, unlike the properties of the other message, so any holder of the message can
        ''' replace the list.
        ''' </summary>
        Public Property lPresencas() As List(Of InovarServices.AtividadesNaoLetivas.Presenca)
            Get
                Return _lPresencas
            End Get
            Set(ByVal value As List(Of InovarServices.AtividadesNaoLetivas.Presenca))
                _lPresencas = value
            End Set
        End Property

        Private _lFaltas As List(Of InovarServices.AtividadesNaoLetivas.Falta)
        ''' <summary>
        ''' Same reference behaviour as lPresencas: the setter replaces the list without copying it.
        ''' </summary>
        Public Property lFaltas() As List(Of InovarServices.AtividadesNaoLetivas.Falta)
            Get
                Return _lFaltas
            End Get
            Set(ByVal value As List(Of InovarServices.AtividadesNaoLetivas.Falta))
                _lFaltas = value
            End Set
        End Property
    End Class
End Namespace
