' Declares further message classes, grouped into regions, each passing source to MessageBase and
' storing any payload it carries. Most payloads are read-only. CurriculoEscolhidoHabilitacoes,
' GraficosGraficoSelecionadoAlterado and EscolheuAlunoParaIdentificacao, however, expose setters,
' so their contents can change after construction. The ENEB classes repeat one four-class pattern
' for 4Ano, 6Ano and 9Ano, so a receiver tells the year only from the type. Lists, byte arrays and
' DTOs are kept by reference rather than copied.
Imports InovarMais.Core.Bus
Imports InovarMais.Core.Shared

Namespace Msg
#Region "Habilitações"
''' <summary>
''' Identifies a clicked disciplina by five values: the matriz curricular, disciplina, opcao group
''' and curso keys, plus the DisciplinaGlobal flag. All five are fixed after construction, and zero
''' keys pass through unchecked.
''' </summary>
Public Class DisciplinaDoCursoClicada
    Inherits MessageBase
    ''' <summary>
    ''' VB ignores case, so disciplinaGlobal in the body refers to the parameter and not the
    ''' DisciplinaGlobal property; the underscore fields are the only writable targets.
    ''' </summary>
    Public Sub New(source As String, pkMatrizCurricular As Integer, pkDisciplina As Integer, disciplinaGlobal As Boolean, pkGrupoOpcaoDisciplinar As Integer, pkCurso As Integer)
        MyBase.New(source)
        _PK_MatrizCurricular = pkMatrizCurricular
        _PK_Disciplina = pkDisciplina
        _DisciplinaGlobal = disciplinaGlobal
        _PK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar
        _PK_Curso = pkCurso
    End Sub

    Private _PK_MatrizCurricular As Integer
    Private _PK_Disciplina As Integer
    Private _DisciplinaGlobal As Boolean
    Private _PK_GrupoOpcaoDisciplinar As Integer
    Private _PK_Curso As Integer
    Public ReadOnly Property PK_MatrizCurricular As Integer
        Get
            Return _PK_MatrizCurricular
        End Get
    End Property
    Public ReadOnly Property PK_Disciplina As Integer
        Get
            Return _PK_Disciplina
        End Get
    End Property
    Public ReadOnly Property DisciplinaGlobal As Boolean
        Get
            Return _DisciplinaGlobal
        End Get
    End Property
    Public ReadOnly Property PK_GrupoOpcaoDisciplinar As Integer
        Get
            Return _PK_GrupoOpcaoDisciplinar
        End Get
    End Property
    Public ReadOnly Property PK_Curso As Integer
        Get
            Return _PK_Curso
        End Get
    End Property
End Class
''' <summary>
''' The payload is exposed as public auto-properties whose names begin with an underscore. They read
''' like fields but are settable properties, so any holder can change them after construction.
''' </summary>
Public Class CurriculoEscolhidoHabilitacoes
    Inherits MessageBase

    Public Property _listaDisciplinas As List(Of InovarServices.DALDTOs.DTOHabilitacoesSecundarioNotasComCores)
    Public Property _fk_Curso As Integer
    Public Property _EquivalenciaEstrangeira10Ano As Boolean
    Public Property _EquivalenciaEstrangeira11Ano As Boolean
    Public Property _NotaEquivalenciaEstrangeira As Double

    ''' <summary>
    ''' eq10 and eq11 are independent flags, and notaEq is stored even when both are False; readers
    ''' check the flags before using _NotaEquivalenciaEstrangeira.
    ''' </summary>
    Public Sub New(source As String, listaDisciplinas As List(Of InovarServices.DALDTOs.DTOHabilitacoesSecundarioNotasComCores), fkCurso As Integer, eq10 As Boolean, eq11 As Boolean, notaEq As Double)
        MyBase.New(source)
        ' The list is shared with the caller, not copied; Nothing is stored as Nothing.
        _listaDisciplinas = listaDisciplinas
        _fk_Curso = fkCurso
        _EquivalenciaEstrangeira10Ano = eq10
        _EquivalenciaEstrangeira11Ano = eq11
        _NotaEquivalenciaEstrangeira = notaEq
    End Sub
End Class
#End Region

''' <summary>
''' Names a docente by key and text; the paraapagar argument is stored and read back as Apagado.
''' </summary>
Public Class DocenteAlterado
    Inherits MessageBase
    Public Sub New(source As String, pkProfessor As Integer, professor As String, paraapagar As Boolean)
        MyBase.New(source)
        _PK_Professor = pkProfessor
        _Professor = professor
        _Apagado = paraapagar
    End Sub
    Private _PK_Professor As Integer
    Private _Professor As String
    Private _Apagado As Boolean
    Public ReadOnly Property PK_Professor As Integer
        Get
            Return _PK_Professor
        End Get
    End Property
    Public ReadOnly Property Professor As String
        Get
            Return _Professor
        End Get
    End Property
    Public ReadOnly Property Apagado As Boolean
        Get
            Return _Apagado
        End Get
    End Property
End Class

''' <summary>
''' Carries the assiduidade id with the Novo flag, both readable only.
''' </summary>
Public Class DadosAssiduidadeAlterados
    Inherits MessageBase
    Public Sub New(source As String, _IDAssiduidadeAlunoECT As Integer, Novo As Boolean)
        MyBase.New(source)
        _IDAssiduidadeECT = _IDAssiduidadeAlunoECT
        _Novo = Novo
    End Sub
    Private _IDAssiduidadeECT As Integer
    Private _Novo As Boolean
    Public ReadOnly Property IDAssiduidadeECT As Integer
        Get
            Return _IDAssiduidadeECT
        End Get
    End Property
    Public ReadOnly Property Novo As Boolean
        Get
            Return _Novo
        End Get
    End Property
End Class

''' <summary>
''' Uses the InovarServices DTOListaEmpresas, so it is not interchangeable with
''' DadosEmpresaAlteradosProfissional, which uses the InovarProfissionalDAL one.
''' </summary>
Public Class DadosEmpresaAlterados
    Inherits MessageBase
    Public Sub New(ByVal Source As String, _Empresa As InovarServices.DALDTOs.DTOListaEmpresas)
        MyBase.New(Source)
        _DadosEmpresa = _Empresa
    End Sub
    Private _DadosEmpresa As InovarServices.DALDTOs.DTOListaEmpresas
    Public ReadOnly Property DadosEmpresa As InovarServices.DALDTOs.DTOListaEmpresas
        Get
            Return _DadosEmpresa
        End Get
    End Property
End Class

''' <summary>
''' Keyed by PK_Matricula, where the Profissional estagio message names its id IDMatriculaFCT.
''' </summary>
Public Class DadosEstagioAlunoECTAlterados
    Inherits MessageBase
    Public Sub New(source As String, pkMatricula As Integer)
        MyBase.New(source)
        _PK_Matricula = pkMatricula
    End Sub
    Private _PK_Matricula As Integer
    Public ReadOnly Property PK_Matricula As Integer
        Get
            Return _PK_Matricula
        End Get
    End Property
End Class

Public Class NovaEmpresaCriada
    Inherits MessageBase
    Public Sub New(ByVal Source As String)
        MyBase.New(Source)
    End Sub
End Class


#Region "Nota Enviada de Escolas"

''' <summary>
''' Each year suffix has four classes. ConcluiuExportacaoOuImportacao and EscolheuDisciplinas carry
''' no data, EscolheuTurmasPara carries turma keys, and InicouExportacao carries a path.
''' </summary>
Public Class ConcluiuExportacaoOuImportacaoENEB4Ano
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class EscolheuDisciplinasENEB4Ano
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class EscolheuTurmasParaENEB4Ano
    Inherits MessageBase
    ''' <summary>
    ''' pksTurmas is stored by reference. An empty list passes through empty, and Nothing makes
    ''' PksTurmas return Nothing.
    ''' </summary>
    Public Sub New(source As String, pksTurmas As List(Of Integer))
        MyBase.New(source)
        _PksTurmas = pksTurmas
    End Sub
    Private _PksTurmas As List(Of Integer)
    Public ReadOnly Property PksTurmas As List(Of Integer)
        Get
            Return _PksTurmas
        End Get
    End Property
End Class

Public Class InicouExportacaoENEB4Ano
    Inherits MessageBase
    ''' <summary>
    ''' caminho is kept as text with no validation and is read back as Path.
    ''' </summary>
    Public Sub New(source As String, caminho As String)
        MyBase.New(source)
        _Path = caminho
    End Sub
    Private _Path As String
    Public ReadOnly Property Path As String
        Get
            Return _Path
        End Get
    End Property
End Class

Public Class ConcluiuExportacaoOuImportacaoENEB6Ano
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class EscolheuDisciplinasENEB6Ano
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class EscolheuTurmasParaENEB6Ano
    Inherits MessageBase
    ''' <summary>
    ''' Same pattern as the 4Ano class: the list reference is kept, not copied.
    ''' </summary>
    Public Sub New(source As String, pksTurmas As List(Of Integer))
        MyBase.New(source)
        _PksTurmas = pksTurmas
    End Sub
    Private _PksTurmas As List(Of Integer)
    Public ReadOnly Property PksTurmas As List(Of Integer)
        Get
            Return _PksTurmas
        End Get
    End Property
End Class

Public Class InicouExportacaoENEB6Ano
    Inherits MessageBase
    Public Sub New(source As String, caminho As String)
        MyBase.New(source)
        _Path = caminho
    End Sub
    Private _Path As String
    Public ReadOnly Property Path As String
        Get
            Return _Path
        End Get
    End Property
End Class

Public Class ConcluiuExportacaoOuImportacaoENEB9Ano
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class EscolheuDisciplinasENEB9Ano
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class EscolheuTurmasParaENEB9Ano
    Inherits MessageBase
    ''' <summary>
    ''' Same pattern again, for the 9Ano variant.
    ''' </summary>
    Public Sub New(source As String, pksTurmas As List(Of Integer))
        MyBase.New(source)
        _PksTurmas = pksTurmas
    End Sub
    Private _PksTurmas As List(Of Integer)
    Public ReadOnly Property PksTurmas As List(Of Integer)
        Get
            Return _PksTurmas
        End Get
    End Property
End Class

Public Class InicouExportacaoENEB9Ano
    Inherits MessageBase
    Public Sub New(source As String, caminho As String)
        MyBase.New(source)
        _Path = caminho
    End Sub
    Private _Path As String
    Public ReadOnly Property Path As String
        Get
            Return _Path
        End Get
    End Property
End Class

''' <summary>
''' GraficosEscolaSelecionadaAlterada and GraficosRecalculados carry no data; of the three chart
''' messages, only GraficosGraficoSelecionadoAlterado has a payload.
''' </summary>
Public Class GraficosEscolaSelecionadaAlterada
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class GraficosGraficoSelecionadoAlterado
    Inherits MessageBase
    ''' <summary>
    ''' Me is needed because the parameters share the properties' names under VB's case-insensitive
    ''' rules. Without it, DataGeracao = dataGeracao would assign the parameter to itself and leave
    ''' the property at its default.
    ''' </summary>
    Public Sub New(source As String, dataGeracao As DateTime, tipo As Type)
        MyBase.New(source)
        Me.DataGeracao = dataGeracao
        Me.Tipo = tipo
    End Sub

    Public Property DataGeracao As DateTime
    ''' <summary>
    ''' Holds a System.Type object as passed, with no check, so Nothing is accepted.
    ''' </summary>
    Public Property Tipo As Type
End Class
Public Class GraficosRecalculados
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

''' <summary>
''' Three payload-free saved-summary messages follow, one per kind, told apart only by type.
''' </summary>
Public Class GravouSumario
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class
Public Class GravouSumarioApoio
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class
Public Class GravouSumarioCargo
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class GridAlunosNEESemLinhas
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

#End Region

#Region "Identificação"
''' <summary>
''' Processo and CanEdit are read-only, but App has a public setter, so a receiver can replace the
''' AppItem after construction.
''' </summary>
Public Class EscolheuAlunoParaIdentificacao
    Inherits MessageBase
    Public Sub New(source As String, processo As Integer, canEdit As Boolean, app As AppItem)
        MyBase.New(source)
        ' Me.App is required because the parameter app matches the property name
        ' case-insensitively. An unqualified App = app would assign the parameter to itself and
        ' leave _App as Nothing.
        Me.App = app
        _Processo = processo
        _CanEdit = canEdit
    End Sub

    Private _Processo As Integer
    Private _CanEdit As Boolean
    Private _App As AppItem
    Public ReadOnly Property Processo As Integer
        Get
            Return _Processo
        End Get
    End Property
    Public ReadOnly Property CanEdit As Boolean
        Get
            Return _CanEdit
        End Get
    End Property
    Public Property App As AppItem
        Get
            Return _App
        End Get
        Set(value As AppItem)
            _App = value
        End Set
    End Property
End Class
''' <summary>
''' Carries only the processo number passed in.
''' </summary>
Public Class IdentificacaoNovaGravada
    Inherits MessageBase
    Public Sub New(source As String, processo As Integer)
        MyBase.New(source)
        _Processo = processo
    End Sub

    Private _Processo As Integer
    Public ReadOnly Property Processo As Integer
        Get
            Return _Processo
        End Get
    End Property
End Class
Public Class ImportouPropostasParaClassificacoes
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class
''' <summary>
''' Carries a finished report as raw bytes with a name, an extension and a content type.
''' </summary>
Public Class ImprimeRelatorio
    Inherits MessageBase
    ''' <summary>
    ''' extensao and tipo default independently. New(source, bytes, name) gives Ext ".pdf" and Tipo
    ''' Pdf, but New(source, bytes, name, ".xlsx") still leaves Tipo at Pdf, so a caller changing
    ''' format must pass both.
    ''' </summary>
    Public Sub New(source As String, file As Byte(), name As String, Optional extensao As String = ".pdf", Optional tipo As DownloadContentType = DownloadContentType.Pdf)
        MyBase.New(source)
        ' The byte array is kept by reference, so any later change to it by the caller shows
        ' through FileBytes.
        _FileBytes = file
        _Name = name
        _Ext = extensao
        _Tipo = tipo

    End Sub
    Private _FileBytes As Byte()
    Private _Name As String
    Private _Ext As String
    Private _Tipo As DownloadContentType
    Public ReadOnly Property FileBytes As Byte()
        Get
            Return _FileBytes
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property Ext As String
        Get
            Return _Ext
        End Get
    End Property
    Public ReadOnly Property Tipo As DownloadContentType
        Get
            Return _Tipo
        End Get
    End Property
End Class

Public Class ImprimeRelatorioApoiosPorDocente
    Inherits MessageBase
    ''' <summary>
    ''' The docente id list is shared with the caller; an empty list passes through as empty.
    ''' </summary>
    Public Sub New(source As String, lIDDocentes As List(Of Integer))
        MyBase.New(source)
        _LIDDocentes = lIDDocentes
    End Sub
    Private _LIDDocentes As List(Of Integer)
    Public ReadOnly Property LIDDocentes As List(Of Integer)
        Get
            Return _LIDDocentes
        End Get
    End Property
End Class


Public Class InseriuNovasDisciplinas
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

''' <summary>
''' Two payload-free clearing messages, one plain and one for the Substituicao variant.
''' </summary>
Public Class LimpaAlunosParaFaltaEmSumarios
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

Public Class LimpaAlunosParaFaltaEmSumariosSubstituicao
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class
Public Class LimpaSeleccaoMenuCima
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class
Public Class MenuCimaClicado
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

''' <summary>
''' Carries a single Boolean, estado; the message does not name which controls it applies to.
''' </summary>
Public Class MudaEstadoControlosRelatoriosDisciplinasApoio
    Inherits MessageBase
    Public Sub New(source As String, estado As Boolean)
        MyBase.New(source)
        _estado = estado
    End Sub
    Private _estado As Boolean
    Public ReadOnly Property estado As Boolean
        Get
            Return _estado
        End Get
    End Property
End Class

Public Class MudarPerfilPrograma
    Inherits MessageBase
    Public Sub New(source As String)
        MyBase.New(source)
    End Sub
End Class

#End Region

#Region "Habilitações"

''' <summary>
''' Pairs PK_Matricula with a Double Nota, both stored as given. It sits in a second Habilitações
''' region of the same namespace.
''' </summary>
Public Class DadosRegistoPAFAlterados
    Inherits MessageBase
    Public Sub New(source As String, pkMatricula As Integer, nota As Double)
        MyBase.New(source)
        _PK_Matricula = pkMatricula
        _Nota = nota
    End Sub
    Private _PK_Matricula As Integer
    Public ReadOnly Property PK_Matricula As Integer
        Get
            Return _PK_Matricula
        End Get
    End Property
    Private _Nota As Double
    Public ReadOnly Property Nota As Double
        Get
            Return _Nota
        End Get
    End Property
End Class
#End Region

End Namespace
