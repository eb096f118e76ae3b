' Builds the EB009 class-list report for one or more selected classes and logs RGPD access to the
' listed students. The parameterless Print checks the selection, captures the user entity, caller
' IP and view name, clears the id list and opens PrePrint with Imprime as its callback. Imprime
' renders each class through ImprimeRelacaoTurma1Ciclo, which adds that class's FK_Aluno values to
' the shared list. It then publishes everything into PDF and passes the list to SaveRGPDLog.
Imports InovarAlunos.Relatorios.Crystal
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.RGPD_Helper

Public Class EB009
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Defaults to True and is changed only by Print(send), so the value carries over to later
    ''' clicks. It is passed to PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Collects FK_Aluno values from every class printed in one run. Print resets it and
    ''' SaveRGPDLog consumes it.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    ''' <summary>
    ''' When fromRelatorios is True, TurmasAutoFill is skipped and the session's class selection is
    ''' left unfilled.
    ''' </summary>
    Public Sub New(Optional fromRelatorios As Boolean = False)
        Dim sess = SessionHelper.GetFromSession
        If Not fromRelatorios Then
            sess.Report.TurmasAutoFill()
        End If

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB009")
        Me.ButtonToolTip = "Relação de turma (1º Ciclo)"
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.ensinobasico}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Built fresh on each read: every ReportDataNeeded value starts as False, then only
            ' Turma and Turmas are set to True.
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each entry As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data(entry) = False
            Next
            data(ReportDataNeeded.Turma) = True
            data(ReportDataNeeded.Turmas) = True
            Return data
        End Get
    End Property

    Private Sub Print()
        Dim sess = SessionHelper.GetFromSession
        ' Either a single class or a multi-class selection is required. If both are empty, the
        ' user is warned and nothing is published or logged.
        If sess.Report.FK_Turma = 0 AndAlso sess.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' These are captured before the dialog opens, so SaveRGPDLog, reached later through the
        ' Imprime callback, logs this click's user, IP and view.
        Me._entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        Me._ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        Me._vista = $"{Me.NomeReduzidoRelatorio} {Me.NomeExtensoRelatorio}"
        Me._idsAlunos = New List(Of Integer)

        PrePrint.Open(AddressOf Imprime,
                      PrePrint.Opcao.PDF_DOC_Excel,
                      PrePrint.Opcao.NomeAlunoAbreviado,
                      PrePrint.Opcao.AgruparPorAnoEscolar)
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim sess = SessionHelper.GetFromSession

        ' A non-empty Turmas selection takes precedence over FK_Turma. For example, with keys 12
        ' and 15 selected, both classes are rendered and FK_Turma is ignored.
        If sess.Report.Turmas.Count > 0 Then
            For Each t In sess.Report.Turmas
                Me.ImprimeRelacaoTurma1Ciclo(t.Key, data.Formato,
                                             data.NomeAbreviado, data.AgruparPorAnoEscolar)
            Next
        Else
            Me.ImprimeRelacaoTurma1Ciclo(sess.Report.FK_Turma, data.Formato,
                                         data.NomeAbreviado, data.AgruparPorAnoEscolar)
        End If

        ' The document is published once, after all classes have been added. Because logging comes
        ' after publishing, an exception while publishing leaves no RGPD entry.
        Me._pdf = PublishWithFileName(Me._send, data, Me.NomeReduzidoRelatorio)
        Me.SaveRGPDLog(Me._idsAlunos)
    End Sub

    Private Sub ImprimeRelacaoTurma1Ciclo(pkTurma As Integer, tipo As InovarMais.Core.[Shared].DownloadContentType,
                                          nomeAbreviado As Boolean, agruparPorAno As Boolean)
        Dim sess = SessionHelper.GetFromSession
        Dim app = ApplicationHelper.GetFromApplication

        Dim sql As New InovarServices.EnsinoBasico.Impressao.EB009
        Dim srv As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()
        Dim escolaSrv As New InovarServices.GLOBAL_.EscolaService()
        Dim turmaSrv As New InovarServices.EnsinoBasico.TurmaService()

        Dim r As New Relatorios.Alunos.EB009(
            New Relatorios.Alunos.EB009.Construtor With {
            .IDRelatorio = Me.NomeReduzidoRelatorio,
             .Escola = escolaSrv.DaNomeEscolaPelaTurma(pkTurma),
             .AnoLetivo = sess.AnoLectivo.Texto,
             .Turma = turmaSrv.DaNomeTurmaComAno(pkTurma, True),
             .ProfessorTitular = srv.DaDirectorTurma(pkTurma)
         })

        Dim dt = sql.Listar(pkTurma, sess.AnoLectivo.Inteiro, app.Config.NumPautaTurmaProcesso, 31,
                            nomeAbreviado, onlyWithNewData:=False, identificarAbandonos:=False, ignorarDataTransferencia:=False)
        Dim rows = dt.ToTypedList(Of Relatorios.Alunos.EB009.Formula)

        ' NumPautaTurmaProcesso chooses Nome or NumMatricula as the student order, and grouping
        ' puts Ano first. For example, with grouping on and the setting off, (Ano 2, Mat 5), (Ano
        ' 1, Mat 9), (Ano 1, Mat 3) become (1,3), (1,9), (2,5).
        If agruparPorAno Then
            If app.Config.NumPautaTurmaProcesso Then
                r.AddSource(rows _
                    .OrderBy(Function(x) x.Ano) _
                    .ThenBy(Function(x) x.Nome))
            Else
                r.AddSource(rows _
                    .OrderBy(Function(x) x.Ano) _
                    .ThenBy(Function(x) x.NumMatricula))
            End If
        Else
            If app.Config.NumPautaTurmaProcesso Then
                r.AddSource(rows.OrderBy(Function(x) x.Nome))
            Else
                r.AddSource(rows.OrderBy(Function(x) x.NumMatricula))
            End If
        End If

        Me.AddPage(r, tipo, False)

        ' Distinct applies only within this class, so a student in two printed classes is added
        ' twice; SaveRGPDLog deduplicates the list.
        Me._idsAlunos.AddRange(dt.Distinct("FK_Aluno"))
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' No log is written when no ids were collected. Data de nascimento is the only field
        ' recorded.
        If idsAlunos.HasItems Then
            Dim rgpdCampos = {"Data de nascimento"}.ToList
            Dim fks = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList)
            Dim log = RGPD_Helper.BuildLog(Me._ip, Me._vista, fks, rgpdCampos, Me._entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub
End Class
