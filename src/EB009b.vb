' Builds the EB009b class-list report for one or more selected classes and logs RGPD access per
' student and per enrolment. The parameterless Print checks the selection, captures the user
' entity, caller IP and view name, clears the pair list and opens PrePrint with the PrePrintDTO
' overload of Print as its callback. That overload renders each class through
' ImprimeRelacaoTurma1Ciclo. It then publishes everything into PDF and sends the collected
' (FK_Aluno, FK_Matricula) pairs to SaveRGPDLog.
Imports InovarAlunos.Relatorios.Crystal
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.RGPD_Helper

Public Class EB009b
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Defaults to True and is set only by Print(send), so the value carries over to later clicks.
    ''' It is passed to PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Holds one entry per data row of every class printed in a run and is not deduplicated here.
    ''' Print resets it and SaveRGPDLog consumes it.
    ''' </summary>
    Private _idsAlunosMatriculas As List(Of IdsAlunoMatricula)

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    ''' <summary>
    ''' The session's class selection is used as it stands, since nothing here calls TurmasAutoFill.
    ''' </summary>
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB009b")
        Me.ButtonToolTip = "Relação de turma com ASE e NEE (1º Ciclo)"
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

        ' These are captured before the dialog opens, so the log written after publishing uses
        ' this click's user, IP and view.
        Me._entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        Me._ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        Me._vista = $"{Me.NomeReduzidoRelatorio} {Me.NomeExtensoRelatorio}"
        Me._idsAlunosMatriculas = New List(Of IdsAlunoMatricula)

        ' AddressOf Print here binds the Print(PrePrintDTO) overload, which passes
        ' data.DiaCalculoIdade to each class's query as dia.
        PrePrint.Open(AddressOf Print,
                      PrePrint.Opcao.DiaCalculoIdade,
                      PrePrint.Opcao.PDF_DOC_Excel,
                      PrePrint.Opcao.NomeAlunoAbreviado,
                      PrePrint.Opcao.AgruparPorAnoEscolar)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Dim sess = SessionHelper.GetFromSession

        ' A non-empty Turmas selection takes precedence over FK_Turma: each key is rendered in
        ' turn and FK_Turma is ignored.
        If sess.Report.Turmas.Count > 0 Then
            For Each t In sess.Report.Turmas
                Me.ImprimeRelacaoTurma1Ciclo(t.Key, data.Formato, data.DiaCalculoIdade,
                                             data.NomeAbreviado, data.AgruparPorAnoEscolar)
            Next
        Else
            Me.ImprimeRelacaoTurma1Ciclo(sess.Report.FK_Turma, data.Formato,
                                         data.DiaCalculoIdade, data.NomeAbreviado, data.AgruparPorAnoEscolar)
        End If

        ' The document is published once, after all classes have been added. Because logging comes
        ' after publishing, an exception while publishing leaves no RGPD entry.
        Me._pdf = PublishWithFileName(Me._send, data, Me.NomeReduzidoRelatorio)
        Me.SaveRGPDLog(Me._idsAlunosMatriculas)
    End Sub

    Private Sub ImprimeRelacaoTurma1Ciclo(pkTurma As Integer, tipo As InovarMais.Core.[Shared].DownloadContentType,
                                          dia As Integer, nomeAbreviado As Boolean, agruparPorAno As Boolean)
        Dim sess = SessionHelper.GetFromSession
        Dim app = ApplicationHelper.GetFromApplication

        Dim sql As New InovarServices.EnsinoBasico.Impressao.EB009B
        Dim srv As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()
        Dim escolaSrv As New InovarServices.GLOBAL_.EscolaService()
        Dim turmaSrv As New InovarServices.EnsinoBasico.TurmaService()

        ' The EB009b report uses EB009's Construtor for its header, and the rows below are typed
        ' as EB009.Formula.
        Dim r As New Relatorios.Alunos.EB009b(
            New Relatorios.Alunos.EB009.Construtor With {
            .IDRelatorio = Me.NomeReduzidoRelatorio,
            .AnoLetivo = sess.AnoLectivo.Texto,
            .Turma = turmaSrv.DaNomeTurmaComAno(pkTurma, True),
            .Escola = escolaSrv.DaNomeEscolaPelaTurma(pkTurma),
            .ProfessorTitular = srv.DaDirectorTurma(pkTurma)
         })

        Dim dt = sql.Listar(pkTurma, sess.AnoLectivo.Inteiro, app.Config.NumPautaTurmaProcesso,
                            dia, nomeAbreviado, False)
        Dim rows = dt.ToTypedList(Of Relatorios.Alunos.EB009.Formula)

        ' NumPautaTurmaProcesso chooses Nome or NumMatricula as the order, with Ano first when
        ' grouping. For example, without grouping and with the setting on, names C, A, B become A,
        ' B, C.
        If agruparPorAno Then
            If app.Config.NumPautaTurmaProcesso Then
                r.AddSource(
                    rows.OrderBy(Function(x) x.Ano) _
                    .ThenBy(Function(x) x.Nome))
            Else
                r.AddSource(
                    rows.OrderBy(Function(x) x.Ano) _
                    .ThenBy(Function(x) x.NumMatricula))
            End If
        Else
            If app.Config.NumPautaTurmaProcesso Then
                r.AddSource(
                    rows.OrderBy(Function(x) x.Nome))
            Else
                r.AddSource(
                    rows.OrderBy(Function(x) x.NumMatricula))
            End If
        End If

        Me.AddPage(r, tipo, False)

        ' Each row adds its FK_Aluno and FK_Matricula, with 0 given to Try as the fallback. A
        ' student listed twice therefore produces two entries.
        For Each i As DataRow In dt.Rows
            Me._idsAlunosMatriculas.Add(New IdsAlunoMatricula(
                                    i.Try("FK_Aluno", 0),
                                    i.Try("FK_Matricula", 0)))
        Next
    End Sub

    Private Sub SaveRGPDLog(idsAlunosMatriculas As IEnumerable(Of IdsAlunoMatricula))
        ' No log is written when no pairs were collected.
        If idsAlunosMatriculas.HasItems Then
            Dim camposAluno = {"Data de nascimento"}.ToList
            Dim camposMatricula = {"ASE", "NEE"}.ToList
            ' Fields are logged per entity type: Data de nascimento against each Aluno, and ASE
            ' and NEE against each Matricula.
            Dim d = New Dictionary(Of TipoEntidadeRGPD, List(Of String))
            d(TipoEntidadeRGPD.Aluno) = camposAluno
            d(TipoEntidadeRGPD.Matricula) = camposMatricula
            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(idsAlunosMatriculas.ToList, True,
                                                    True, False,
                                                    False, False, False,
                                                    Me._ip, "InovarAlunos",
                                                    Me._vista, Me._entUtilizador,
                                                    d)
        End If
    End Sub
End Class
