' Builds monthly attendance sheets for AEC subjects, one PDF page per teacher and subject, and
' publishes them as one file. A click runs Print(), which builds the pre-print options and hands
' them to Print(conf) as its callback. Print(conf) validates the choices and starts a background
' task. That task runs ImprimeAll for teachers picked in the dialog, or Imprime for the session's
' current teacher, and SendReport then publishes the pages into _pdf using the _send flag.
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico

Public Class EB216
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Set only by the constructor. When True, the dialog also offers a multiple choice of
    ''' teachers.
    ''' </summary>
    Private fromMenuGestaoEstatisticaAEC As Boolean
    Private _send As Boolean = True

    Public Sub New(fromMenuGestaoEstatisticaAEC As Boolean)
        Me.fromMenuGestaoEstatisticaAEC = fromMenuGestaoEstatisticaAEC
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB216")
        ButtonToolTip = "Ficha de assiduidade (modelo municipal)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded member maps to False, so no data is flagged as needed.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each nVal In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(CInt(nVal)) = False
            Next
            Return dict
        End Get
    End Property

    Private Sub Print()
        Dim session = SessionHelper.GetFromSession
        Dim opcoes = {Tuple.Create(PrePrint.Opcao.Mes, New Object() {}),
                   Tuple.Create(PrePrint.Opcao.DisciplinasDocenteAEC, New Object() {})}.ToList
        If fromMenuGestaoEstatisticaAEC Then
            opcoes.Add(Tuple.Create(PrePrint.Opcao.DocentesEscolhaMultipla, CType({PreImpressao_DocentesEscolhaMultipla.TipoCarregamento.Todos, True}, Object())))
        End If
        PrePrint.Open(AddressOf Print, opcoes.ToArray)
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim session = SessionHelper.GetFromSession
        Dim app = ApplicationHelper.GetFromApplication
        ' A teacher is required either from the dialog or from the session. Subjects are required
        ' only when no teacher list was returned, because ImprimeAll looks the subjects up for
        ' each teacher.
        If conf.Docentes Is Nothing AndAlso session.Report.FK_Professor = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente)
            Exit Sub
        End If
        If String.IsNullOrWhiteSpace(conf.MesDesignacao) Then
            MyMsg.W("Não selecionou um mês válido")
            Exit Sub
        End If
        If conf.Docentes Is Nothing AndAlso Not conf.DisciplinasDocenteAEC.Any Then
            MyMsg.W("Tem que selecionar uma disciplina.")
            Exit Sub
        End If

        ' Read here, before the task starts, so the background lambda uses these captured locals.
        Dim orgaoGestao = app.Escola.TipoOrgaoGestao
        Dim nomeOrgaoGestao = app.Escola.NomeOrgaoGestao

        Dim asyncTask = New ASyncTask(300)
        ' A non-empty teacher list goes to ImprimeAll. An empty or missing list falls back to the
        ' session teacher and the subjects picked in the dialog.
        If conf.Docentes IsNot Nothing AndAlso conf.Docentes.Any Then
            asyncTask.Run(Sub()
                              ImprimeAll(conf.Docentes, conf.MesNumero, conf.MesDesignacao, conf.AnoCivilDoMes, session.AnoLectivo.Inteiro, orgaoGestao, nomeOrgaoGestao)
                          End Sub, AddressOf SendReport)
        Else
            asyncTask.Run(Sub()
                              Imprime(session.Report.FK_Professor, conf.MesNumero, conf.MesDesignacao, conf.DisciplinasDocenteAEC, conf.AnoCivilDoMes, session.AnoLectivo.Inteiro, orgaoGestao, nomeOrgaoGestao)
                          End Sub, AddressOf SendReport)
        End If
    End Sub


    Private Sub ImprimeAll(docentes As Dictionary(Of Integer, String), mes As Integer, mesDesignacao As String, anoCivilDoMes As Integer, anoLetivo As Integer, orgaoGestao As String, nomeOrgaoGestao As String)
        Dim ServicePrint = New InovarServices.EnsinoBasico.Impressao.EB216
        Dim Service216 = New InovarServices.EnsinoBasico.Impressao.EB216

        Dim dataInicio = New Date(anoCivilDoMes, mes, 1)
        Dim dataFim = dataInicio.AddMonths(1).AddDays(-1)

        ' Teachers are ordered by name. For each teacher, subjects with the same Pk_Disciplina are
        ' collapsed to their first entry and ordered by full name, giving one page per teacher and
        ' subject pair.
        For Each kvp In docentes.OrderBy(Function(x) x.Value)
            For Each disc In Service216.GetDisciplinasDoProfessorAEC(kvp.Key, anoLetivo).GroupBy(Function(x) x.Pk_Disciplina).Select(Function(x) x.FirstOrDefault).OrderBy(Function(x) x.NomeExtenso)
                Dim rp = ServicePrint.Imprime(kvp.Key, mes, mesDesignacao, disc.Pk_Disciplina, disc.NomeExtenso, anoCivilDoMes, anoLetivo, orgaoGestao, nomeOrgaoGestao)
                AddPage(rp, DownloadContentType.PDF, False)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Prints one page per subject in the order the list supplies, with no deduplication.
    ''' </summary>
    Private Sub Imprime(idProfessor As Integer, mes As Integer, mesDesignacao As String, disciplinas As List(Of InovarServices.EnsinoBasico.Impressao.EB216.Disciplinas), anoCivilDoMes As Integer, anoLetivo As Integer, orgaoGestao As String, nomeOrgaoGestao As String)
        Dim ServicePrint = New InovarServices.EnsinoBasico.Impressao.EB216

        For Each disc In disciplinas

            Dim rp = ServicePrint.Imprime(idProfessor, mes, mesDesignacao, disc.Pk_Disciplina, disc.NomeExtenso, anoCivilDoMes, anoLetivo, orgaoGestao, nomeOrgaoGestao)
            AddPage(rp, DownloadContentType.PDF, False)
        Next
    End Sub

    Private Sub SendReport()
        ' Always publishes as PDF, matching the format every page was added with.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)
    End Sub

End Class
