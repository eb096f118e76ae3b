' Builds the EB208 assessment-criteria report as a toolbar button that other screens can also
' drive through IAmReportButton. Print() checks that a class is selected, unless one of the two
' area flags is set, and then opens the PrePrint dialog. When the user confirms, the dialog calls
' the private Print overload with the chosen options. That overload fills a MyData object from the
' session and starts one of three generators on an ASyncTask, each finishing in SendReport. The
' format picked in the dialog is kept in _tipo so the page builders and SendReport use the same
' one, and the published bytes end up in _pdf for the PDF property.
Imports EnsinoBasico.DataWarehouse
Imports EnsinoBasico.Entities
Imports i9.Reports.DataContracts
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Web.UI
Imports InovarMais.Reporting
Imports InovarMais.Relatorios.Crystal
Imports i9.Services.Reports
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports PlanoDeTurma
Imports Relatorios.Entities
Imports Relatorios.WebImpl
Imports Relatorios.Helper
Imports Telerik.Reporting
Imports Gizmox.WebGUI.Forms
Imports DL54

Partial Public Class EB208
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' Passed to PublishWithFileName in SendReport; Print(send) overwrites it, while the
    ''' parameterless Print keeps the default True.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private Shared _isCEF As Boolean = False
    Private Shared _nomeCurso As String = ""
    Private Shared _anoTurma As String = ""
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private _idsAlunos As List(Of Integer)
    Private _tipo As DownloadContentType
    Private _isProfissional As Boolean
    Private _fromAreaAdmCursosCriteriosAval As Boolean
    Private _fromDocenteAvalInstAval As Boolean
    Private _temCriteriosV2 As Boolean
    Private _isDT As Boolean

    ''' <summary>
    ''' Calls the parameterless constructor first, so the button text, tooltip and click action are
    ''' set before the flags that choose the generation path in Print.
    ''' </summary>
    Sub New(isProfissional As Boolean, fromAreaAdmCursosCriteriosAval As Boolean, fromDocenteAvalInstAval As Boolean, temCriteriosV2 As Boolean, isDT As Boolean)
        MyClass.New()
        _isProfissional = isProfissional
        _fromAreaAdmCursosCriteriosAval = fromAreaAdmCursosCriteriosAval
        _fromDocenteAvalInstAval = fromDocenteAvalInstAval
        _temCriteriosV2 = temCriteriosV2
        _isDT = isDT
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Sub New()
        ButtonText = "EB208"
        ButtonToolTip = "Critérios de avaliação"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Starts with every ReportDataNeeded value set to False, so only Turma and Turmas are
            ' reported as needed.
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(item) = False
            Next
            needed(ReportDataNeeded.Turma) = True
            needed(ReportDataNeeded.Turmas) = True
            Return needed
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New Global.InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        ' Stored before the dialog opens because the value is only read later, in SendReport,
        ' after the asynchronous generation ends.
        _send = send
        Print()
    End Sub

    Public Overloads Sub Print()
        ' The selected-classes check applies only to the per-class path; both area flags build
        ' their report without Turmas.
        If Not _fromAreaAdmCursosCriteriosAval AndAlso Not _fromDocenteAvalInstAval AndAlso SessionHelper.GetFromSession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = Me.GetCallerIP()
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _idsAlunos = New List(Of Integer)

        Dim opcoesExtra As New List(Of PrePrint.Opcao) From {PrePrint.Opcao.PDF_DOC}

        ' The all-subjects-and-modules option is offered in the course-admin area, or in the
        ' teacher area only when _isDT is set.
        If _fromAreaAdmCursosCriteriosAval OrElse (_fromDocenteAvalInstAval AndAlso _isDT) Then
            opcoesExtra.Add(PrePrint.Opcao.TodasDisciplinasModulos)
        End If

        ' PrePrint calls the private Print(conf) overload once the user confirms.
        PrePrint.Open(AddressOf Print, opcoesExtra.ToArray)
    End Sub
    Private Overloads Sub Print(conf As PrePrintDTO)
        Dim session As SessionHelper = SessionHelper.GetFromSession()
        ' Kept in a field because the page builders and SendReport run later on the async task and
        ' read the format from here.
        _tipo = conf.Formato

        Dim rptbook As New ReportBook
        ' When _isProfissional is set, the school year and its text come from
        ' AnoLectivoProfissional, otherwise from AnoLectivo; the filter ids are the EB208-specific
        ' values stored in the session report.
        Dim data As New MyData With {
            .Aplicacao = If(_isProfissional, AppItem.Profissional, AppItem.EnsinoBasico),
            .AnoLetivoPeriodoAtivo = session.AnoLectivo.Periodo,
            .AnoLetivo = If(_isProfissional, session.AnoLectivoProfissional.AnoLectivoInteiro, session.AnoLectivo.Inteiro),
            .AnoLetivoTexto = If(_isProfissional, session.AnoLectivoProfissional.AnoLectivoTexto, session.AnoLectivo.Texto),
            .IDRelatorio = "EB208",
            .TodasAsDisciplinas = conf.TodasDisciplinasDaTurma,
            .IdAno = session.Report.IDAno_EB208,
            .IdDisciplina = session.Report.IDDisciplina_EB208,
            .IdTipoDisciplina = session.Report.IDTipoDisciplina_EB208,
            .IdOfertaCurso = session.Report.IDOfertaCurso_EB208,
            .IdModulo = session.Report.IDModulo_EB208,
            .IdTurma = session.Report.IDTurma_EB208,
            .IdGrupoOpcaoDisciplinar = session.Report.IDGrupoOpcaoDisciplinar_EB208,
            .TodasDisciplinasModulos = conf.TodasDisciplinasEModulos
        }
        If _fromAreaAdmCursosCriteriosAval Then
            Dim at = New ASyncTask(300, "", Nothing)
            at.Run(AddressOf GenerateRptDisciplinas, data, AddressOf SendReport)
        ElseIf _fromDocenteAvalInstAval Then
            Dim at = New ASyncTask(300, "", Nothing)
            at.Run(AddressOf GenerateRptDisciplinasTurma, data, AddressOf SendReport)
        Else
            ' For example, with three classes selected, IdsTurmas holds their three keys; with
            ' none, it falls back to the single class in FK_Turma.
            If session.Report.Turmas.Count > 0 Then
                data.IdsTurmas = session.Report.Turmas.Keys.ToList()
            Else
                data.IdsTurmas = New List(Of Integer) From {session.Report.FK_Turma}
            End If
            Dim at = New ASyncTask(300, "", Nothing)
            at.Run(AddressOf PrintMassiveData, data, AddressOf SendReport)
        End If

    End Sub
    Private Sub PrintMassiveData(param As Object)
        Dim conf As MyData = CType(param, MyData)

        ' The same MyData instance is reused: each pass overwrites IdTurma, and NomeTurma in the
        ' builders, so one page per class is appended in list order.
        For Each idTurma In conf.IdsTurmas
            conf.IdTurma = idTurma
            If _isProfissional Then
                conf.Aplicacao = AppItem.Profissional
                GeneratePorTurmaProfissional(conf)
            Else
                GeneratePorTurma(conf)
            End If
        Next

    End Sub
    Private Sub GeneratePorTurma(conf As MyData)
        ' Gets the class name with its year from the basic-education service; the professional
        ' builder below uses the professional DAL instead.
        Dim nome = New Global.InovarServices.EnsinoBasico.TurmaService().DaNomeTurmaComAno(conf.IdTurma)
        conf.NomeTurma = nome
        conf.AnoLetivo = conf.AnoLetivo
        conf.AnoLetivoTexto = conf.AnoLetivoTexto
        Me.AddPage(GenerateRpt(conf), _tipo, False)
    End Sub
    Private Sub GeneratePorTurmaProfissional(conf As MyData)
        Dim nome = New InovarProfissionalDAL.DAL.TurmaService().DaNomeDaTurma(conf.IdTurma, False)
        conf.NomeTurma = nome
        conf.AnoLetivo = conf.AnoLetivo
        conf.AnoLetivoTexto = conf.AnoLetivoTexto
        Me.AddPage(GenerateRptProfissional(conf), _tipo, False)
    End Sub
    Private Sub SendReport()
        ' Publishes the accumulated pages in the chosen format and keeps the bytes so callers can
        ' read them through PDF.
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio, False)
    End Sub

End Class
