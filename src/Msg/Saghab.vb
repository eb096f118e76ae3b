' Defines the message types that parts of the program exchange, most of them deriving from
' MessageBase and handing a source string to its constructor. Many carry no payload, so the
' message type alone says what happened. The rest capture DTOs, lists or ids in their constructor
' and expose them through properties that the receiver reads. These store references rather than
' copies, so the sender and every receiver see the same objects. AlterouDisciplinaNoMenuInicial
' stands apart: it takes no source, and it fills a different subset of its properties depending on
' which constructor built it, with Tipo recording which one.
Option Strict On

Imports InovarMais.Core.Bus

Namespace Msg

    ''' <summary>
    ''' Carries nothing besides the source, so a receiver can only react to the fact that this
    ''' message was raised. The same holds for every class below whose constructor takes only
    ''' source.
    ''' </summary>
    Public Class AdicionaAlunoParaApoio
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AdicionaAlunoParaNEE
        Inherits MessageBase

        ''' <summary>
        ''' Holds whatever reference the constructor was given, with no null check, so a receiver
        ''' may get Nothing.
        ''' </summary>
        Private _dto As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial

        Public Sub New(ByVal source As String, ByVal dto As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)
            MyBase.New(source)
            _dto = dto
        End Sub

        ''' <summary>
        ''' The setter lets a receiver swap in another DTO for later readers of this message.
        ''' Assigning here leaves the sender's own variable untouched, but changing members of the
        ''' DTO it returns changes the sender's object too.
        ''' </summary>
        Public Property dto() As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial
            Get
                Return _dto
            End Get
            Set(ByVal value As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)
                _dto = value
            End Set
        End Property
    End Class

    Public Class AdicionaDisciplinas12AnoHabilitacoes
        Inherits MessageBase

        ''' <summary>
        ''' The list is shared with the caller, so items added or removed after the message is built
        ''' are visible to its receivers.
        ''' </summary>
        Private _ListaDisciplinas As List(Of InovarServices.DALDTOs.DTOHabilitacoesSecundarioNotasComCores)

        Public Sub New(ByVal source As String, ByVal listaD As List(Of InovarServices.DALDTOs.DTOHabilitacoesSecundarioNotasComCores))
            MyBase.New(source)
            _ListaDisciplinas = listaD
        End Sub

        Public Property ListaDisciplinas() As List(Of InovarServices.DALDTOs.DTOHabilitacoesSecundarioNotasComCores)
            Get
                Return _ListaDisciplinas
            End Get
            Set(ByVal value As List(Of InovarServices.DALDTOs.DTOHabilitacoesSecundarioNotasComCores))
                _ListaDisciplinas = value
            End Set
        End Property
    End Class

    Public Class AdicionaRelatorioAGridNEE
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AdicionouFactores
        Inherits MessageBase

        ''' <summary>
        ''' Uses the same DTO type as AdicionaAlunoParaNEE but exposes it under the name processo,
        ''' so receivers must read that property instead of dto.
        ''' </summary>
        Private _processo As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial

        Public Sub New(ByVal source As String, ByVal processo As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)
            MyBase.New(source)
            _processo = processo
        End Sub

        Public Property processo() As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial
            Get
                Return _processo
            End Get
            Set(ByVal value As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)
                _processo = value
            End Set
        End Property
    End Class

    Public Class AgrupamentosActivadosAlterados
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlteraAlunosAulasApoio
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlteracaoActividadesNaoLectivas
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlteracaoMatricula
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlteracaoTransicaoAno
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlteracoesNasNotasAluno
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlteracoesNosCursos
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlteraDatasDificuldadesApoios
        Inherits MessageBase

        ''' <summary>
        ''' The difficulty DTO, exposed read-only through Dificuldade.
        ''' </summary>
        Private _dto As InovarServices.DALDTOs.dtoDificuldades
        ''' <summary>
        ''' Ids exposed through idsDificuldadesAAplicarDataEncerramento; the constructor stores this
        ''' list as given, including Nothing.
        ''' </summary>
        Private _lDificuldadesApoio As List(Of Integer)

        ''' <summary>
        ''' The two payload parameters are stored independently; no check ties the ids to the DTO
        ''' passed with them.
        ''' </summary>
        Public Sub New(ByVal source As String, ByVal dificuldade As InovarServices.DALDTOs.dtoDificuldades, ByVal idsDificuldadesAAplicarDataEncerramento As List(Of Integer))
            MyBase.New(source)
            _dto = dificuldade
            _lDificuldadesApoio = idsDificuldadesAAplicarDataEncerramento
        End Sub

        ''' <summary>
        ''' Read-only means only that the reference can't be replaced; the DTO's own members stay
        ''' writable.
        ''' </summary>
        Public ReadOnly Property Dificuldade() As InovarServices.DALDTOs.dtoDificuldades
            Get
                Return _dto
            End Get
        End Property

        ''' <summary>
        ''' The property name matches the constructor parameter even though the field behind it has
        ''' another name, so search by the property when tracing uses.
        ''' </summary>
        Public ReadOnly Property idsDificuldadesAAplicarDataEncerramento() As List(Of Integer)
            Get
                Return _lDificuldadesApoio
            End Get
        End Property
    End Class

    Public Class AlteraDatasDificuldadesDescritivas
        Inherits MessageBase

        Private _dto As InovarServices.DALDTOs.dtoDificuldades

        ''' <summary>
        ''' The parameter k becomes the payload that the dto property returns.
        ''' </summary>
        Public Sub New(ByVal source As String, ByVal k As InovarServices.DALDTOs.dtoDificuldades)
            MyBase.New(source)
            _dto = k
        End Sub

        Public ReadOnly Property dto() As InovarServices.DALDTOs.dtoDificuldades
            Get
                Return _dto
            End Get
        End Property
    End Class

    Public Class AlteraDatasInicioProcessoNEE
        Inherits MessageBase

        ''' <summary>
        ''' Same payload shape as AlterouProcesso and AdicionaAlunoParaNEE; only the message type
        ''' tells receivers which change occurred.
        ''' </summary>
        Private _dto As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial

        Public Sub New(ByVal source As String, ByVal dto As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)
            MyBase.New(source)
            _dto = dto
        End Sub

        Public Property dto() As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial
            Get
                Return _dto
            End Get
            Set(ByVal value As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)
                _dto = value
            End Set
        End Property
    End Class

    Public Class AlteraDisciplinas
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlteraNomeFotoAlunoBase
        Inherits MessageBase

        ''' <summary>
        ''' Set once by the constructor and read-only afterwards, so derived messages such as
        ''' AlteraNomeFotoAluno carry exactly one student id.
        ''' </summary>
        Private _IDAluno As Int32

        ''' <summary>
        ''' The parameter name starts with an underscore, like a field, but it is the incoming id
        ''' copied into _IDAluno.
        ''' </summary>
        Public Sub New(ByVal source As String, ByVal _IDAlunoAlterado As Int32)
            MyBase.New(source)
            _IDAluno = _IDAlunoAlterado
        End Sub

        Public ReadOnly Property IDAluno() As Int32
            Get
                Return _IDAluno
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Derives from MessageBase directly, not from AlteraNomeFotoAlunoBase, so a TypeOf check for
    ''' the base class will not match this message even though it also carries IDAluno.
    ''' </summary>
    Public Class AlteraNomeFotoAlunoWithPreFieldFilling
        Inherits MessageBase

        ''' <summary>
        ''' Fills every property at construction so a receiver has the name, process number and
        ''' class or situation text without looking them up again.
        ''' </summary>
        Public Sub New(ByVal source As String, idAluno As Integer, nomeAluno As String, numeroProcesso As Integer, nomeTurmaSituacao As String)
            MyBase.New(source)
            Me.IDAluno = idAluno
            Me.NomeAluno = nomeAluno
            Me.NumeroProcesso = numeroProcesso
            Me.NomeTurmaSituacao = nomeTurmaSituacao
        End Sub

        ''' <summary>
        ''' Auto-properties with public setters, so unlike AlteraNomeFotoAlunoBase any holder of the
        ''' message can overwrite these values.
        ''' </summary>
        Public Property IDAluno() As Int32
        Public Property NomeAluno() As String
        Public Property NumeroProcesso() As Int32
        Public Property NomeTurmaSituacao() As String
    End Class

    ''' <summary>
    ''' Adds no members; it reuses the base payload under its own type, so receivers can tell it
    ''' apart from other messages derived from AlteraNomeFotoAlunoBase.
    ''' </summary>
    Public Class AlteraNomeFotoAluno
        Inherits AlteraNomeFotoAlunoBase
        Public Sub New(ByVal source As String, ByVal idAlunoAlterado As Int32)
            MyBase.New(source, idAlunoAlterado)

        End Sub
    End Class

    Public Class AlteraValoresCombos
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlterouActivacaoCursos
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlterouCargaHoraria
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlterouClassesNotas
        Inherits MessageBase

        ''' <summary>
        ''' The list is stored by reference in IntervalosNotas; passing Nothing is accepted.
        ''' </summary>
        Public Sub New(ByVal source As String, ByVal classesNotas As List(Of InovarServices.ClassesNotas))
            MyBase.New(source)
            Me.IntervalosNotas = classesNotas
        End Sub

        Public Property IntervalosNotas() As List(Of InovarServices.ClassesNotas)
    End Class

    Public Class AlterouDadosEncEdc
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    ''' <summary>
    ''' Does not inherit MessageBase and takes no source string. Its four constructors each set Tipo
    ''' first and then fill only the properties that apply to that kind. Every other property keeps
    ''' its default, 0, Nothing or False, so a receiver should check Tipo before trusting a field.
    ''' </summary>
    Public Class AlterouDisciplinaNoMenuInicial

        ''' <summary>
        ''' Used for Tipo Disciplina. It is the only constructor that sets PK_MatrizCurricular and
        ''' PK_TipoDisciplina, from the pkMatrizCurricular and pkTipo parameters.
        ''' </summary>
        Public Sub New(ByVal pkDisciplina As Integer, ByVal pkMatricula As Integer, ByVal pkLinhaMatricula As Integer, ByVal aluno As String, ByVal fkGrupoOpcaoDisciplinar As Integer, ByVal pkTurma As Integer, ByVal pkMatrizCurricular As Integer, ByVal pkAluno As Integer, ByVal pkTipo As Integer)
            Me.Tipo = TipoDisciplina.Disciplina
            Me.PK_Disciplina = pkDisciplina
            Me.PK_Matricula = pkMatricula
            Me.PK_LinhaMatricula = pkLinhaMatricula
            Me.Aluno = aluno
            Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.PK_Turma = pkTurma
            Me.PK_MatrizCurricular = pkMatrizCurricular
            Me.PK_Aluno = pkAluno
            Me.PK_TipoDisciplina = pkTipo
        End Sub

        ''' <summary>
        ''' Used for Tipo AtividadeNaoLetiva. It sets only the two lists; lPresencas may be left
        ''' out, and then NaoLetivasPresencas is Nothing. All key fields such as PK_Aluno remain 0.
        ''' </summary>
        Public Sub New(ByVal lFaltas As List(Of InovarServices.AtividadesNaoLetivas.Falta), Optional ByVal lPresencas As List(Of InovarServices.AtividadesNaoLetivas.Presenca) = Nothing)
            Me.Tipo = TipoDisciplina.AtividadeNaoLetiva
            Me.NaoLetivasFaltas = lFaltas
            Me.NaoLetivasPresencas = lPresencas
        End Sub

        ''' <summary>
        ''' Used for Tipo Apoio, the only kind that fills Disciplina, DisciplinaDoProf, Grupo,
        ''' PK_Professor and FK_SituacaoDaMatricula. It does not set PK_MatrizCurricular or
        ''' PK_TipoDisciplina, so those read 0.
        ''' </summary>
        Public Sub New(ByVal pkDisciplina As Integer, ByVal disciplina As String, ByVal pkMatricula As Integer, ByVal pkLinhaMatricula As Integer, ByVal aluno As String, ByVal disciplinaDoProf As Boolean, ByVal pkAno As Boolean, ByVal fkGrupoOpcaoDisciplinar As Integer, ByVal pkTurma As Integer, ByVal fkSituacaoDaMatricula As Integer, ByVal idProfessor As Integer, ByVal grupo As String, ByVal idAluno As Integer)
            Me.Tipo = TipoDisciplina.Apoio
            Me.PK_Disciplina = pkDisciplina
            Me.Disciplina = disciplina
            Me.PK_Matricula = pkMatricula
            Me.PK_LinhaMatricula = pkLinhaMatricula
            Me.Aluno = aluno
            Me.DisciplinaDoProf = disciplinaDoProf
            Me.PK_Ano = CInt(pkAno)
            Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.PK_Turma = pkTurma
            Me.FK_SituacaoDaMatricula = fkSituacaoDaMatricula
            Me.Grupo = grupo
            Me.PK_Professor = idProfessor
            Me.PK_Aluno = idAluno
        End Sub

        ''' <summary>
        ''' Used for Tipo AtividadeExtra. It sets just PK_Aluno, IdAtividadeExtra and AnoLetivo;
        ''' everything else keeps its default.
        ''' </summary>
        Public Sub New(ByVal idAtividadeExtra As Integer, ByVal idAluno As Integer, ByVal anoLetivo As Integer)
            Me.Tipo = TipoDisciplina.AtividadeExtra
            Me.PK_Aluno = idAluno
            Me.IdAtividadeExtra = idAtividadeExtra
            Me.AnoLetivo = anoLetivo
        End Sub

        ''' <summary>
        ''' Tells the receiver which constructor built the message and, therefore, which of the
        ''' properties below hold real values.
        ''' </summary>
        Public Property Tipo() As TipoDisciplina
        Public Property NaoLetivasPresencas() As List(Of InovarServices.AtividadesNaoLetivas.Presenca)
        Public Property NaoLetivasFaltas() As List(Of InovarServices.AtividadesNaoLetivas.Falta)
        Public Property PK_Disciplina() As Integer
        Public Property PK_Matricula() As Integer
        Public Property PK_LinhaMatricula() As Integer
        Public Property Aluno() As String
        Public Property FK_GrupoOpcaoDisciplinar() As Integer
        Public Property PK_Turma() As Integer
        Public Property PK_MatrizCurricular() As Integer
        Public Property PK_Aluno() As Integer
        Public Property PK_TipoDisciplina() As Integer
        Public Property PK_Professor() As Integer
        Public Property Grupo() As String
        Public Property Disciplina() As String
        Public Property DisciplinaDoProf() As Boolean
        Public Property PK_Ano() As Integer
        Public Property FK_SituacaoDaMatricula() As Integer
        Public Property IdAtividadeExtra() As Integer
        Public Property AnoLetivo() As Integer

        ''' <summary>
        ''' The values are fixed explicitly from 0 to 3, so reordering the members does not change
        ''' the number stored in Tipo. Disciplina, being 0, is also the value Tipo would have had if
        ''' no constructor had set it.
        ''' </summary>
        Public Enum TipoDisciplina As Integer
            Disciplina = 0
            AtividadeNaoLetiva = 1
            Apoio = 2
            AtividadeExtra = 3
        End Enum
    End Class

    Public Class AlterouDRE
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlterouFaltas
        Inherits MessageBase

        ''' <summary>
        ''' Declared before the constructor but filled by it; Nothing when the caller passed no ids.
        ''' </summary>
        Public Property IdsAlunos() As List(Of Integer)

        ''' <summary>
        ''' idsAlunos is optional and defaults to Nothing, so receivers must handle both a list of
        ''' ids and no list at all.
        ''' </summary>
        Public Sub New(ByVal source As String, Optional ByVal idsAlunos As List(Of Integer) = Nothing)
            MyBase.New(source)
            Me.IdsAlunos = idsAlunos
        End Sub
    End Class

    Public Class AlterouNomeCurriculo
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlterouNotasExames
        Inherits MessageBase

        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

    Public Class AlterouNumeracaoAlunos
        Inherits MessageBase

        ''' <summary>
        ''' Integer-to-Integer map taken from the caller as is; this class adds no checks on keys or
        ''' values.
        ''' </summary>
        Private _DicAlunos As Dictionary(Of Integer, Integer)

        Public Sub New(ByVal source As String, ByVal alunos As Dictionary(Of Integer, Integer))
            MyBase.New(source)
            _DicAlunos = alunos
        End Sub

        ''' <summary>
        ''' Read-only only at the reference level: the dictionary it returns can still be changed by
        ''' any receiver, and the sender sees those changes.
        ''' </summary>
        Public ReadOnly Property DicAlunos() As Dictionary(Of Integer, Integer)
            Get
                Return _DicAlunos
            End Get
        End Property
    End Class

    Public Class AlterouProcesso
        Inherits MessageBase

        ''' <summary>
        ''' Same DTO type as the other NEE messages; the setter below lets it be replaced after
        ''' construction.
        ''' </summary>
        Private _dto As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial

        Public Sub New(ByVal source As String, ByVal dto As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)
            MyBase.New(source)
            _dto = dto
        End Sub

        Public Property dto() As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial
            Get
                Return _dto
            End Get
            Set(ByVal value As InovarServices.DALDTOs.DtoAlunoPropostoParaEnsinoEspecial)
                _dto = value
            End Set
        End Property
    End Class

    Public Class AlterouSituacaoMatricula
        Inherits MessageBase

        ''' <summary>
        ''' Set once in the constructor; there is no setter, so it can't change after the message is
        ''' created.
        ''' </summary>
        Private _ID_Aluno As Integer

        Public Sub New(ByVal source As String, ByVal idAluno As Integer)
            MyBase.New(source)
            _ID_Aluno = idAluno
        End Sub

        Public ReadOnly Property ID_Aluno() As Integer
            Get
                Return _ID_Aluno
            End Get
        End Property
    End Class

    Public Class AlterouSumarioApoioClicado
        Inherits MessageBase

        ''' <summary>
        ''' Each field below is filled from the constructor argument of the same meaning and is
        ''' exposed through a read-only property.
        ''' </summary>
        Private _DataFalta As Date
        ''' <summary>
        ''' Kept as text exactly as the caller passed it; nothing here parses or validates it.
        ''' </summary>
        Private _TempoLectivo As String
        Private _IDDisciplina As Int32
        Private _IDSumarioApoio As Int32
        Private _Grupo As String
        ''' <summary>
        ''' The start and end times are strings, not dates, so any comparison or parsing falls to
        ''' the receiver.
        ''' </summary>
        Private _HoraInicio As String
        Private _HoraTermo As String
        Private _IDProfessor As Int32
        Private _ListaFaltas As List(Of InovarProfissionalDAL.DALDTOs.DTOSumarioFaltaApoio)


        ''' <summary>
        ''' diaFalta becomes DataFalta. The seven payload values are copied in order into their
        ''' fields, with no check that HoraInicio comes before HoraTermo.
        ''' </summary>
        Public Sub New(ByVal source As String, diaFalta As Date, tempoLectivo As String, idDisciplina As Int32, idSumarioApoio As Int32, grupo As String, horaInicio As String, horaTermo As String)
            MyBase.New(source)
            _DataFalta = diaFalta
            _TempoLectivo = tempoLectivo
            _IDDisciplina = idDisciplina
            _IDSumarioApoio = idSumarioApoio
            _Grupo = grupo
            _HoraInicio = horaInicio
            _HoraTermo = horaTermo

        End Sub

        Public ReadOnly Property DataFalta() As Date
            Get
                Return _DataFalta
            End Get
        End Property

        Public ReadOnly Property TempoLectivo() As String
            Get
                Return _TempoLectivo
            End Get
        End Property


        ''' <summary>
        ''' Int32 is the same type as Integer, so this id can be compared directly with the Integer
        ''' ids in the other messages.
        ''' </summary>
        Public ReadOnly Property IDDisciplina() As Int32
            Get
                Return _IDDisciplina
            End Get
        End Property

        Public ReadOnly Property IDSumarioApoio() As Int32
            Get
                Return _IDSumarioApoio
            End Get
        End Property

        Public ReadOnly Property Grupo() As String
            Get
                Return _Grupo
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

        Public ReadOnly Property IDProfessor() As Int32
            Get
                Return _IDProfessor
            End Get
        End Property

        Public ReadOnly Property ListaFaltas() As List(Of InovarProfissionalDAL.DALDTOs.DTOSumarioFaltaApoio)
            Get
                Return _ListaFaltas
            End Get
        End Property
    End Class

End Namespace
