' Builds absence-day communication documents, one page per student enrolment, and publishes them
' as a single file. A button click goes through Print, which opens a pre-print dialog; its
' callback ImprimeAsync picks the enrolments and runs ImprimeAll in a background task, with Finish
' passed alongside. PrintComunicacoes takes a direct path for one enrolment, always in PDF, and
' runs the same steps synchronously. The private fields are shared state: SetDadosComuns must fill
' the RGPD log fields and the print locality, and _tipo must be set, before ImprimeAll and
' ImprimeOne read them.
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Dates
Imports InovarMais.Core.Web.Extensions.UI

Public Class EB028D
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    Implements IAmReportComunicacoes

    Public Sub New()
        ' NomeReduzidoRelatorio later passes this ButtonText back through the same helper together
        ' with the class name.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB028D")
        ButtonToolTip = "Comunicação de dias de faltas"
        SetActionToPrintClick(AddressOf Print)
    End Sub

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
    ''' <summary>
    ''' Stores the send flag for Finish, which reads it when publishing, and then runs the
    ''' interactive flow.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Secundário, NivelEnsino.Basico_1_Ciclo, NivelEnsino.Basico_2_Ciclo}
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded member gets an entry set to False, and only Turma, Aluno and Alunos
    ''' are then switched to True.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each nVal In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim val = CType(nVal, ReportDataNeeded)
                dict(val) = False
            Next
            dict(ReportDataNeeded.Turma) = True
            dict(ReportDataNeeded.Aluno) = True
            dict(ReportDataNeeded.Alunos) = True
            Return dict
        End Get
    End Property

#Region "Variáveis"

    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _modulo As String
    Private _vista As String
    ''' <summary>
    ''' Stays True unless Print(send) or PrintComunicacoes overwrites it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Stays empty until SetDadosComuns runs, and is printed as the document's Concelho.
    ''' </summary>
    Private _escolaLocalidadeImpressao As String = ""
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    Private _extensao As String

#End Region

#Region "Imprimir"

    Private Sub Print()
        Bus.Publish(Of EnsinoBasico.Msg.ClicouNumaImpressao)(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))

        Dim session = SessionHelper.GetFromSession

        'Preenche LOGS RGPD
        SetDadosComuns(session.User, ApplicationHelper.GetFromApplication.Escola.LocalidadeImpressao)

        ' The dialog offers a date range, an all-students choice and a PDF/DOC format choice, and
        ' hands the chosen settings to ImprimeAsync.
        PrePrint.Open(AddressOf ImprimeAsync, PrePrint.Opcao.DataInicio_DataTermo,
                                      PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC)
    End Sub

    ''' <summary>
    ''' The period runs from 1 September of anoLetivo to the current moment, so anoLetivo N starts
    ''' on 1 September of year N. The format is fixed to PDF before any page is added.
    ''' </summary>
    Private Sub ImprimeFromComunicacoes(idTurma As Integer, idMatricula As Integer, anoLetivo As Integer, escolaLocalidadeImpressao As String, userLogRGPD As SessionHelperUser)
        SetDadosComuns(userLogRGPD, escolaLocalidadeImpressao)
        _tipo = DownloadContentType.PDF
        _extensao = ".pdf"
        ImprimeAll(idTurma, {idMatricula}.ToList, New Date(anoLetivo, 9, 1), Now)
        Finish()
    End Sub

    ''' <summary>
    ''' The values stored here are passed to GetDados for RGPD logging. _vista joins the short and
    ''' long report names with a space.
    ''' </summary>
    Private Sub SetDadosComuns(user As SessionHelperUser, escolaLocalidadeImpressao As String)
        ' Guarda para o LOG do RGPD qual a entidade necessária para a impressão, para o caso de, por ex, a impressão ser direta com processamento, olhar para o sistema para ver se pode exibir a msg
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador(user)
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _modulo = "LandaRia"
        _escolaLocalidadeImpressao = escolaLocalidadeImpressao
    End Sub

    Private Sub ImprimeAsync(configs As PrePrintDTO)
        _tipo = configs.Formato
        _extensao = configs.Extensao
        Dim idsMatriculas As New List(Of Integer)
        Dim session = SessionHelper.GetFromSession
        Dim idTurma = session.Report.FK_Turma
        If configs.TodosAlunos Then
            Dim matriculasService = New MatriculasNovoLayoutService
            idsMatriculas = matriculasService.Get_PKsMatriculaEAlunoDaTurma(idTurma).Keys.ToList
        Else
            idsMatriculas = session.Report.Matriculas.Keys.ToList
            If Not idsMatriculas.Contains(session.Report.FK_Matricula) Then
                idsMatriculas.Add(session.Report.FK_Matricula)
            End If
        End If

        Dim asyncTask = New ASyncTask(300)
        ' idTurma, idsMatriculas and the dates are captured by the lambda. The task does the page
        ' building, and Finish publishes what ImprimeAll added.
        asyncTask.Run(Sub() ImprimeAll(idTurma, idsMatriculas, configs.DataInicio, configs.DataTermo), AddressOf Finish)
    End Sub

    Private Sub ImprimeAll(idTurma As Integer, idsMatriculas As List(Of Integer), inicio As Date, fim As Date)
        Dim res = InovarServices.EnsinoBasico.Impressao.EB028D.GetDados(idTurma, idsMatriculas, inicio, fim, _ip, _modulo, _vista, _entUtilizador)
        ' GetDados may return several rows per enrolment, and only the first row of each group
        ' becomes a page. For example, rows for enrolments 5, 5 and 7 give two pages.
        For Each matGroup In res.GroupBy(Function(x) x.IdMatricula)
            ImprimeOne(matGroup.First, inicio, fim)
        Next
    End Sub

    Private Sub ImprimeOne(dados As InovarServices.EnsinoBasico.Impressao.EB028D.Result, inicio As Date, fim As Date)
        ' Val reads the leading number of AnoTurma. "3" gives Docente Titular and "7" gives
        ' Diretor de Turma, and text with no leading digits gives 0, which also gives Docente
        ' Titular.
        Dim rpt = New Relatorios.Alunos.EB028d(New Relatorios.Alunos.EB028d.Construtor() With {
            .Ano = dados.AnoTurma,
            .CargoAssinatura = If(Val(dados.AnoTurma) <= 4, "Docente Titular", "Diretor de Turma"),
            .CodPostal = dados.EncEduCodPostal,
            .Concelho = _escolaLocalidadeImpressao,
            .DataDiretorTurma = Utils.ConstroiDataExtenso(Now.Date(), True),
            .DataXaY = "de " & inicio.To_ddmmyyyy_ZeroPadded & " até " & fim.To_ddmmyyyy_ZeroPadded,
            .DiaSemana = dados.DT_AtendimentoDia,
            .DiretorTurma = dados.DT_Nome,
            .EncEducacao = dados.EncEduNome,
            .HoraAtendimento = dados.DT_AtendimentoHora,
            .IDRelatorio = NomeReduzidoRelatorio,
            .Localidade = dados.EncEduLocalidade,
            .Morada = dados.EncEduMorada,
            .NomeAluno = dados.AlunoNome,
            .NumProcesso = dados.AlunoProcesso,
            .Turma = dados.Turma,
            .Legenda = dados.Legenda,
            .MaximoDiasFaltasPermitido = dados.MaximoFaltas,
            .TotalDiasFalta = dados.TotalDiasFaltas
        })
        ' Sorting happens on the Date values before they become dd/mm/yyyy text, because sorting
        ' that text would order by day first.
        Dim faltas = From fts In dados.Faltas.OrderBy(Function(x) x.Data)
                     Select New Relatorios.Alunos.EB028d.Formula.Falta With {
                            .Data = fts.Data.To_ddmmyyyy_ZeroPadded,
                            .Disciplinas = fts.Disciplinas,
                            .Tipo = fts.Tipo
                     }
        rpt.SetToReport(faltas)
        ' Uses the format chosen by the caller, PDF or DOC, which must already be in _tipo.
        AddPage(rpt, _tipo, False)
    End Sub

    Private Sub Finish()
        ' Publishes every page added so far, and keeps the returned bytes for the PDF property.
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)
    End Sub

#End Region

#Region " Imprimir (comunicações) "

    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Clearing pages and _pdf first stops a reused instance from carrying over a previous
        ' run's output. idAluno is not used on this path.
        ClearPages()
        _pdf = Nothing
        _send = send
        ImprimeFromComunicacoes(idTurma, idMatricula, dtoR.MySession.AnoLectivo.Inteiro, dtoR.MyApp.Escola.LocalidadeImpressao, dtoR.MySession.User)
    End Sub

#End Region

End Class
