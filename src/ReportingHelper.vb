' Describes report entries and keeps report-related state for the current web session.
' RelatorioProfissional is a plain holder for one report's code, description, print button, type
' and sensitive-data flag. ReportingHelper exposes shared properties that all read and write
' HttpContext.Current.Session through SessionGet, mostly under keys from Constantes. One page can
' set a value and a later request in the same session can read it back. When a key is absent, each
' getter returns a default instead: an empty list or DataTable, 0, False, or Nothing. Two small
' functions pad a subject abbreviation and return a fixed legend text.
Imports InovarDestaques
Imports InovarDal.Common
Imports System.Web
Imports InovarDal.BaseDados
Imports InovarDal.DAL
Imports InovarDal.Base
Imports InovarDal.Administracao
Imports InovarDal.Seccao
Imports InovarDal
Imports InovarDal.QuestionariosCommonObjects
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Questionarios
Imports System.ComponentModel.DataAnnotations
Imports InovarServices.DALServices
Imports InovarServices.DALDTOs

''' <summary>
''' Holds what a report menu needs for one report. Everything is set through the constructor, and
''' every property can be changed afterwards.
''' </summary>
Public Class RelatorioProfissional

    ''' <summary>
    ''' Backing store for Descricao, despite its name. The constructor writes the description into
    ''' it.
    ''' </summary>
    Private _Nome As String

    Public Property Codigo As String
    Public Property Descricao As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor fills the auto-properties through their implicit underscore-prefixed backing
    ''' fields. _DadosSensiveis is itself the property name, so that assignment goes through the
    ''' property.
    ''' </summary>
    Public Property NomeOriginal As String
    Public Property Printer As IAmReportButton
    Public Property Tipo As Type
    Public Property _DadosSensiveis As Boolean

    ''' <summary>
    ''' The original name comes first in the parameter list, ahead of the code and the description.
    ''' Callers passing values by position must keep this order.
    ''' </summary>
    Public Sub New(ByVal NomeOri As String, ByVal Codigo As String, ByVal Descricao As String, ByVal printer As IAmReportButton, ByVal Tipo As Type, ByVal DadosSensiveis As Boolean)
        _Codigo = Codigo
        _Nome = Descricao
        _Printer = printer
        _Tipo = Tipo
        _NomeOriginal = NomeOri
        _DadosSensiveis = DadosSensiveis
    End Sub
End Class

Public Class ReportingHelper

#Region "Alunos"

    ''' <summary>
    ''' Reading gives Nothing when there is no current HTTP context, so the getters fall back to
    ''' their defaults outside a request. Writing has no such check and needs a current context with
    ''' a session.
    ''' </summary>
    Private Shared Property SessionGet(ByVal key As String) As Object
        Get
            If HttpContext.Current Is Nothing Then Return Nothing
            Return HttpContext.Current.Session(key)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Session(key) = value
        End Set
    End Property

    ''' <summary>
    ''' When the key is absent, the getter returns a new empty list that is not stored in the
    ''' session. Items added to it are lost unless the list is assigned back through the setter.
    ''' </summary>
    Public Shared Property FKs_Alunos() As List(Of Integer)
        Get
            If SessionGet(Constantes.CurrentSessionInovarAlunosFKsAlunos) Is Nothing Then
                Return New List(Of Integer)
            End If
            Return CType(SessionGet(Constantes.CurrentSessionInovarAlunosFKsAlunos), List(Of Integer))
        End Get
        Set(ByVal value As List(Of Integer))
            SessionGet(Constantes.CurrentSessionInovarAlunosFKsAlunos) = value
        End Set
    End Property


#End Region


#Region "programas de Relatorios"

#Region "Ensino Especial"

    ''' <summary>
    ''' Same absent-key rule as FKs_Alunos: the empty DataTable returned is not stored, so it must
    ''' be set back to persist.
    ''' </summary>
    Public Shared Property Reporting_DataTable_Estatistica_Excelencia() As DataTable
        Get
            If SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_Excelencia) Is Nothing Then
                Return New DataTable
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_Excelencia), DataTable)
        End Get
        Set(ByVal value As DataTable)
            SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_Excelencia) = value
        End Set
    End Property

    Public Shared Property Reporting_DataTable_Estatistica_AlunoEX() As DataTable
        Get
            If SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_AlunoEX) Is Nothing Then
                Return New DataTable
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_AlunoEX), DataTable)
        End Get
        Set(ByVal value As DataTable)
            SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_AlunoEX) = value
        End Set
    End Property

    Public Shared Property Reporting_DataTable_Estatistica_GlobalEX() As DataTable
        Get
            If SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_GlobalEX) Is Nothing Then
                Return New DataTable
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_GlobalEX), DataTable)
        End Get
        Set(ByVal value As DataTable)
            SessionGet(Constantes.Current_Session_Reporting_DataTable_Estatistica_GlobalEX) = value
        End Set
    End Property

#End Region


#Region "Gestão Academica"

    ''' <summary>
    ''' Returns 0 when nothing has been stored. The stored object is converted with CType, so it
    ''' must be convertible to Integer.
    ''' </summary>
    Public Shared Property PK_EquipaPedagogicaActa() As Integer
        Get
            If SessionGet(Constantes.Current_Session_Reporting_PK_EquipaPedagogicaActa) Is Nothing Then
                Return 0
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_PK_EquipaPedagogicaActa), Integer)
        End Get
        Set(ByVal value As Integer)
            SessionGet(Constantes.Current_Session_Reporting_PK_EquipaPedagogicaActa) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the key is absent, so an unset flag reads the same as an explicit False.
    ''' </summary>
    Public Shared Property EquipaPedagogicaActaCanUseWork() As Boolean
        Get
            If SessionGet(Constantes.Current_Session_Reporting_EquipaPedagogicaActaCanUseWork) Is Nothing Then
                Return False
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_EquipaPedagogicaActaCanUseWork), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SessionGet(Constantes.Current_Session_Reporting_EquipaPedagogicaActaCanUseWork) = value
        End Set
    End Property

    Public Shared Property PK_MomentoReuniao() As Integer
        Get
            If SessionGet(Constantes.Current_Session_Reporting_PK_MomentoReuniao) Is Nothing Then
                Return 0
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_PK_MomentoReuniao), Integer)
        End Get
        Set(ByVal value As Integer)
            SessionGet(Constantes.Current_Session_Reporting_PK_MomentoReuniao) = value
        End Set
    End Property

#End Region

#Region "Alunos Reporting"

    Public Shared Property From_Comunicacoes_Email As Boolean
        Get
            If SessionGet(Constantes.CurrentSessionInovarAlunosReportingActasFromComunicacoesEmail) Is Nothing Then
                Return False
            End If
            Return CType(SessionGet(Constantes.CurrentSessionInovarAlunosReportingActasFromComunicacoesEmail), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SessionGet(Constantes.CurrentSessionInovarAlunosReportingActasFromComunicacoesEmail) = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other DataTable properties, this one returns Nothing when absent. Callers must
    ''' check for Nothing before using it.
    ''' </summary>
    Public Shared Property DisciplinasPrograma As DataTable
        Get
            If SessionGet(Constantes.CurrentSessionInovarAlunosDisciplinasPrograma) Is Nothing Then
                Return Nothing
            End If
            Return CType(SessionGet(Constantes.CurrentSessionInovarAlunosDisciplinasPrograma), DataTable)
        End Get
        Set(ByVal value As DataTable)
            SessionGet(Constantes.CurrentSessionInovarAlunosDisciplinasPrograma) = value
        End Set
    End Property

#End Region

#Region "Relatorios Apoio Alunos Menus Aluno"

    ''' <summary>
    ''' Returns a new unstored list when absent; changes persist only after assigning it back.
    ''' </summary>
    Public Shared Property ListaRelatoriosApoio() As List(Of DtoApoiosImpressoes)
        Get
            If SessionGet(Constantes.Current_Session_Reporting_ListaRelatoriosApoio) Is Nothing Then
                Return New List(Of DtoApoiosImpressoes)
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_ListaRelatoriosApoio), List(Of DtoApoiosImpressoes))
        End Get
        Set(ByVal value As List(Of DtoApoiosImpressoes))
            SessionGet(Constantes.Current_Session_Reporting_ListaRelatoriosApoio) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when no student has been stored for the support reports.
    ''' </summary>
    Public Shared Property AlunosSeleccionadoRelatoriosApoio() As DtoApoiosImpressoes
        Get
            If SessionGet(Constantes.Current_Session_Reporting_AlunosSeleccionadoRelatoriosApoio) Is Nothing Then
                Return Nothing
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_AlunosSeleccionadoRelatoriosApoio), DtoApoiosImpressoes)
        End Get
        Set(ByVal value As DtoApoiosImpressoes)
            SessionGet(Constantes.Current_Session_Reporting_AlunosSeleccionadoRelatoriosApoio) = value
        End Set
    End Property
#End Region

#Region "Reuniao com encarregado Educação"

    ''' <summary>
    ''' Returns 0 until a meeting key has been stored in this session.
    ''' </summary>
    Public Shared Property PK_ReuniaoEncarregadoEducacao() As Integer
        Get
            If SessionGet(Constantes.CurrentSessionInovarAlunosReportingPKReuniaoEncarregadoEducacao) Is Nothing Then
                Return 0
            End If
            Return CType(SessionGet(Constantes.CurrentSessionInovarAlunosReportingPKReuniaoEncarregadoEducacao), Integer)
        End Get
        Set(ByVal value As Integer)
            SessionGet(Constantes.CurrentSessionInovarAlunosReportingPKReuniaoEncarregadoEducacao) = value
        End Set
    End Property


#End Region

#End Region

#Region "Disciplina Turma e Mapa turma - Menu dos Anos de Turmas e Disciplinas de Turma e Alunos das Turmas"

    'Menu dos Anos de Turmas e Disciplinas de Turma e Alunos das Turmas
    Public Shared Property Reporting_DtoDisciplina_MenuTurmasCurriculos() As InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma
        Get
            ' Returns Nothing when absent, so callers must check before reading the DTO's members.
            If SessionGet(Constantes.Current_Session_Reporting_DtoDisciplina_MenuTurmasCurriculos) Is Nothing Then
                Return Nothing
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_DtoDisciplina_MenuTurmasCurriculos), InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
        End Get
        Set(ByVal value As InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
            SessionGet(Constantes.Current_Session_Reporting_DtoDisciplina_MenuTurmasCurriculos) = value
        End Set
    End Property

#End Region

#Region "Impressão de Municipios Associação Invest"

    ''' <summary>
    ''' The value is kept in the session, so each session sees its own menu helper.
    ''' </summary>
    Private Const MenuMunicipiosSessionKey As String = "ReportingHelper_MenuMunicipios"
    ''' <summary>
    ''' There is no explicit absence check, but CType of Nothing gives Nothing, so an unset helper
    ''' reads as Nothing. The key is a local literal rather than one from Constantes.
    ''' </summary>
    Public Shared Property MenuMunicipios() As ImpressaoMunicipiosHelper
        Get
            Return CType(SessionGet(MenuMunicipiosSessionKey), ImpressaoMunicipiosHelper)
        End Get
        Set(ByVal value As ImpressaoMunicipiosHelper)
            SessionGet(MenuMunicipiosSessionKey) = value
        End Set
    End Property

#End Region

#Region "Atas dos Departamentos "

    ''' <summary>
    ''' Returns 0 when no department minutes ID has been stored.
    ''' </summary>
    Public Shared Property IDAtaDepartamento As Integer
        Get
            If SessionGet(Constantes.Current_Session_Reporting_IDAtaDepartamento) Is Nothing Then
                Return 0
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_IDAtaDepartamento), Integer)
        End Get
        Set(ByVal value As Integer)
            SessionGet(Constantes.Current_Session_Reporting_IDAtaDepartamento) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False until the flag is set for this session.
    ''' </summary>
    Public Shared Property AtaDepartamentoCanUseWord As Boolean
        Get
            If SessionGet(Constantes.Current_Session_Reporting_AtaDepartamentoCanUseWord) Is Nothing Then
                Return False
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_AtaDepartamentoCanUseWord), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SessionGet(Constantes.Current_Session_Reporting_AtaDepartamentoCanUseWord) = value
        End Set
    End Property

#End Region

#Region "Reporting OUTRAS ATAS"

    ''' <summary>
    ''' Returns 0 when no other-minutes ID has been stored.
    ''' </summary>
    Public Shared Property IDAtaOutras As Integer
        Get
            If SessionGet(Constantes.Current_Session_Reporting_IDAtaOutras) Is Nothing Then
                Return 0
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_IDAtaOutras), Integer)
        End Get
        Set(ByVal value As Integer)
            SessionGet(Constantes.Current_Session_Reporting_IDAtaOutras) = value
        End Set
    End Property


    ''' <summary>
    ''' Returns False until the flag is set for this session.
    ''' </summary>
    Public Shared Property AtaOutrasCanUseWord As Boolean
        Get
            If SessionGet(Constantes.Current_Session_Reporting_AtaOutrasCanUseWord) Is Nothing Then
                Return False
            End If
            Return CType(SessionGet(Constantes.Current_Session_Reporting_AtaOutrasCanUseWord), Boolean)
        End Get
        Set(ByVal value As Boolean)
            SessionGet(Constantes.Current_Session_Reporting_AtaOutrasCanUseWord) = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Compares case-insensitively but returns the value in its original case. "FI" and "FJ" get a
    ''' trailing space, so "fi" becomes "fi ". Any other value is returned as given, converted to
    ''' String.
    ''' </summary>
    Public Shared Function TreatSiglaDisciplinaParaPautasProfissional(ByVal SiglaDisciplinaDefault As Object) As String
        Select Case UCase(SiglaDisciplinaDefault)
            Case "FI", "FJ"
                Return SiglaDisciplinaDefault & " "
            Case Else
                Return SiglaDisciplinaDefault
        End Select
    End Function

#Region "PEB REPORTING"
    ''' <summary>
    ''' Returns fixed text with the status abbreviations and their meanings. It reads no state.
    ''' </summary>
    Public Shared Function GetLegenda_P014() As String
        Return "Legenda:  AM - Anulou Matricula; TR - Transferido; EF/RF - Excluído/Retido por Faltas; MT - Mudou de Turma; NF - Não Frequenta; AB - Abandono Escolar"
    End Function
#End Region

End Class
