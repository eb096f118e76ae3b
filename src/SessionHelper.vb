' Keeps one SessionHelper per ASP.NET session, holding helpers for user, school year, reports,
' temporary data and class configuration, plus loose session values. Because the constructor is
' private, callers get the instance through GetFromSession. On first use it creates and stores an
' instance, and it returns the stored one afterwards. The sub-helpers are created with the
' instance and exposed through read-only properties, so they last as long as it does.
Imports System.Web
Imports InovarMais.Core

Public Class SessionHelper
    ''' <summary>
    ''' Session key under which SetToSession stores the instance and GetFromSession reads it back.
    ''' </summary>
    Const SESSIONKEY = "Current_Session_LandaRia"
    Private _User As New SessionHelperUser
    Private _User_profissional As New SessionHelperUser_Profissional

    Private _AnoLectivo As New SessionHelperAnoLectivo
    Private _AnoLectivoProfissional As New SessionHelperAnoLectivoProfissional
    Private _Report As New SessionHelperReport
    Private _Temp As New SessionHelperDadosTemporarios

    Private _ConfigTurmaGlobal As New SessionHelperConfigTurmasGlobal([Shared].AppItem.Alunos)
    ''' <summary>
    ''' Same configuration type as the global one, but built for the Profissional area instead of
    ''' Alunos.
    ''' </summary>
    Private _ConfigTurmaProfissional As New SessionHelperConfigTurmasGlobal([Shared].AppItem.Profissional)


    Public Property IDControloDeAcesso As Integer = Nothing
    Public Property Fk_EscolaEscolhidaParaGraficos As Integer

    Public Property DataTableComDadosGraficos As DataTable

    Public Property ListaUO As List(Of InovarServices.GLOBAL_.TransferenciaAlunosService.EscolaClienteGalmelio)

    Public Property GrafFaltas As Dictionary(Of String, Object)

    Public Property FilePreview As Byte()
    Public property FileNamePreview as String
    Public property FilePreviewContentType as String

    Private _reportProfissional As New SessionHelperReportProfissional
    Public ReadOnly Property ReportProfissional As SessionHelperReportProfissional
        Get
            Return _reportProfissional
        End Get
    End Property

    Public ReadOnly Property User_profissional As SessionHelperUser_Profissional
        Get
            Return _User_profissional
        End Get
    End Property

    Public ReadOnly Property User As SessionHelperUser
        Get
            Return _User
        End Get
    End Property

    Public ReadOnly Property AnoLectivo As SessionHelperAnoLectivo
        Get
            Return _AnoLectivo
        End Get
    End Property

    Public ReadOnly Property AnoLectivoProfissional As SessionHelperAnoLectivoProfissional
        Get
            Return _AnoLectivoProfissional
        End Get
    End Property

    Public ReadOnly Property ConfigTurmaGlobal As SessionHelperConfigTurmasGlobal
        Get
            Return _ConfigTurmaGlobal
        End Get
    End Property

    Public ReadOnly Property ConfigTurmaProfissional As SessionHelperConfigTurmasGlobal
        Get
            Return _ConfigTurmaProfissional
        End Get
    End Property

    Public ReadOnly Property Report As SessionHelperReport
        Get
            Return _Report
        End Get
    End Property

    Public ReadOnly Property Temp As SessionHelperDadosTemporarios
        Get
            Return _Temp
        End Get
    End Property

    ''' <summary>
    ''' Kept directly in the session under its own key rather than in this object. CBool turns a
    ''' missing value into False.
    ''' </summary>
    Public Property HaveContract As Boolean
        Get
            Dim o = HttpContext.Current.Session("Regular_IHaveContract")
            Return CBool(HttpContext.Current.Session("Regular_IHaveContract"))
        End Get
        Set(value As Boolean)
            HttpContext.Current.Session("Regular_IHaveContract") = value
        End Set
    End Property

    Private Sub New()
    End Sub

    Public Sub SetToSession()
        If HttpContext.Current Is Nothing Then
            Return
        End If
        HttpContext.Current.Session(SESSIONKEY) = Me

    End Sub

    Public Shared Function GetFromSession() As SessionHelper
        If HttpContext.Current Is Nothing Then
            ' Without an HTTP context each call returns a new, unstored instance, so values set on
            ' it are not kept.
            Return New SessionHelper
        End If

        If HttpContext.Current.Session(SESSIONKEY) Is Nothing Then
            Dim newItem = New SessionHelper
            newItem.SetToSession()
        End If

        ' DirectCast throws an InvalidCastException if anything other than a SessionHelper is
        ' stored under the key.
        Return DirectCast(HttpContext.Current.Session(SESSIONKEY), SessionHelper)

    End Function
End Class
