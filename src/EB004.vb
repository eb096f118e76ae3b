' Two print buttons produce a class list report for pre-school classes and record which student
' personal data the report exposed. A click runs the parameterless Print. It requires a class in
' the session, stores the user entity, caller IP and view name, then opens a pre-print dialog. The
' dialog's callback renders one page per selected class into a single document and publishes it
' into _pdf. The derived button swaps the report layout and also passes enrolment ids, so its log
' can include enrolment fields.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Extensions.Data
Imports i9.Services.Reports
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico.Impressao
Imports MembershipRolesProfiles.RGPD
Imports InovarServices

Public Class EB004
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' _send decides whether PublishWithFileName sends the result, and it is never reset, so a
    ''' value set by Print(send) carries over to later clicks. _pdf holds the last published output,
    ''' which the PDF property exposes.
    ''' </summary>
    Private _send As Boolean = True, _pdf As Byte()

    ''' <summary>
    ''' These three are filled by the parameterless Print before the dialog opens, then reused for
    ''' every class when the callback writes the data-access logs.
    ''' </summary>
    Protected _entUtilizador As RGPD_LOG_Entidade
    Protected _ip As String
    Protected _vista As String

    Public Sub New()
        MyBase.New
        ' NomeReduzidoRelatorio later passes this ButtonText back through the same helper.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB004")
        Me.ButtonToolTip = "Relação de turma (Pré)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Lets an external caller choose sending, then runs the same selection check and dialog as a
    ''' click.
    ''' </summary>
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.Medio_EB2_3, NivelEnsino.Pre_escolar_EB1_ATL}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' A new dictionary is built on each read, with every enum value set to False, and then only
    ''' the class and class-list entries switched on.
    ''' </summary>
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic = New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            For Each rdn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic.Item(rdn) = False
            Next
            dic.Item(ReportDataNeeded.Turma) = True
            dic.Item(ReportDataNeeded.Turmas) = True
            Return dic
        End Get
    End Property

    Protected Overloads Sub Print()
        Dim sh = SessionHelper.GetFromSession
        ' The warning appears only when no single class and no class list are selected, for
        ' example when FK_Turma is 0 and Turmas is empty. No dialog opens in that case.
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else

            _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
            _ip = General.GetCallerIP(Me)
            _vista = String.Concat(Me.NomeReduzidoRelatorio, " ", Me.NomeExtensoRelatorio)

            ' The age reference day, output format and group-by-age choice made here come back as
            ' the PrePrintDTO handed to the private Print.
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.DiaCalculoIdade, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.AgruparPorIdade)
        End If
    End Sub

    Private Overloads Sub Print(data As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession

        ' A non-empty class list takes precedence over FK_Turma, and each key is treated as a
        ' class id. Every call adds a page to the same document, so publishing happens once, after
        ' the loop.
        If sh.Report.Turmas.Count > 0 Then
            For Each t In sh.Report.Turmas
                Me.ImprimeRelacaoTurmaPre(t.Key, data.Formato, data.DiaCalculoIdade, data.AgruparPorIdade)
            Next
        Else
            Me.ImprimeRelacaoTurmaPre(sh.Report.FK_Turma, data.Formato, data.DiaCalculoIdade, data.AgruparPorIdade)
        End If

        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
    End Sub

    ''' <summary>
    ''' Overridable so EB004b can supply its own layout and log enrolment ids while sharing the
    ''' dispatch in Print.
    ''' </summary>
    Protected Overridable Sub ImprimeRelacaoTurmaPre(pkTurma As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, dia As Integer, agruparPorIdade As Boolean)
        Dim dtoReport As New DTOReport, escService As New GLOBAL_.EscolaService(), oT As New InovarServices.EnsinoBasico.TurmaService, oT2 As New TurmaServiceNovoLayout
        Dim relatorio = New Relatorios.Alunos.EB004.Relatorio(New Relatorios.Alunos.EB004.Construtor With {
            .IDRelatorio = Me.NomeReduzidoRelatorio,
            .AnoLetivo = dtoReport.MySession.AnoLectivo.Texto,
            .EducadoraTitulo = "Educador(a)",
            .Turma = oT.DaNomeTurmaComAno(pkTurma, True),
            .Escola = escService.DaNomeEscolaPelaTurma(pkTurma),
            .Educadora = oT2.DaNomeDT(pkTurma)})

        Dim SE As New InovarServices.EnsinoBasico.Impressao.EB004
        Dim dt As DataTable = SE.Listar(pkTurma, dtoReport.MySession.AnoLectivo.Inteiro, dtoReport.MyApp.Config.NumPautaTurmaProcesso, dia)

        Dim data = dt.ToTypedList(Of Relatorios.Alunos.EB004.Formula)
        ' The default primary order is school year. Grouping by age replaces it with Idade, and
        ' the ThenBy below adds the tie-breaker to whichever primary order was chosen.
        Dim ordered = From l In data Order By l.AnoLetivo
        If agruparPorIdade Then
            ordered = From l In data Order By l.Idade
        End If
        Dim oUtilService As New InovarServices.EnsinoBasico.UtilService()

        ' The same config flag passed to Listar picks the tie-breaker: student name when set,
        ' otherwise the value oUtilService.CInteger returns for NMatricula.
        If dtoReport.MyApp.Config.NumPautaTurmaProcesso Then
            relatorio.AddSource(ordered.ThenBy(Function(l) l.NomeAluno))
        Else
            relatorio.AddSource(ordered.ThenBy(Function(l) oUtilService.CInteger(l.NMatricula)))
        End If

        relatorio.SetToReport()
        Me.AddPage(relatorio, tipo, False)

        ' Ids are taken from the raw DataTable rows. Try yields 0 when FK_Aluno is absent, and
        ' only the student id is supplied here.
        Dim idAlunoIdMatricula As List(Of IdsAlunoMatricula) = New List(Of IdsAlunoMatricula) From {}
        For Each row As DataRow In dt.Rows()
            idAlunoIdMatricula.Add(New IdsAlunoMatricula(row.Try("FK_Aluno", 0)))
        Next
        SaveRGPDLog(idAlunoIdMatricula, Me._ip, "InovarAlunos", Me._vista, Me._entUtilizador)
    End Sub

    Protected Sub SaveRGPDLog(idAlunoIdMatricula As List(Of IdsAlunoMatricula),
                          ip As String,
                          modulo As String,
                          vista As String,
                          entUtilizador As RGPD_LOG_Entidade)
        ' An empty id list writes no log at all.
        If idAlunoIdMatricula.HasItems Then
            Dim tDados As Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String)) = New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
            ' Birth date is always logged for students. The "NEE" and "ASE" enrolment fields are
            ' added only when at least one id has a nonzero IdMatricula, and the third argument
            ' below mirrors whether that key was added.
            tDados(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno) = {"Data nascimento"}.ToList
            If idAlunoIdMatricula.Any(Function(x) x.IdMatricula <> 0) Then
                tDados(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Matricula) = {"NEE", "ASE"}.ToList
            End If
            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(idAlunoIdMatricula, True, tDados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Matricula), False, False, False, False, ip, "InovarAlunos", vista, entUtilizador, tDados)
        End If
    End Sub
End Class

''' <summary>
''' Variant button that renders the EB004b layout from the same data and construction values, and
''' logs enrolment ids alongside student ids.
''' </summary>
Public Class EB004b
    Inherits EB004

    Public Sub New()
        MyBase.New
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB004b")
        Me.ButtonToolTip = "Relação de turma com ASE e NEE (Pré)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' The steps are identical to the base method except for the report class and the enrolment id
    ''' passed per row.
    ''' </summary>
    Protected Overrides Sub ImprimeRelacaoTurmaPre(pkTurma As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, dia As Integer, agruparPorIdade As Boolean)
        Dim dto As New DTOReport, escService As New GLOBAL_.EscolaService(), oT As New InovarServices.EnsinoBasico.TurmaService, oT2 As New TurmaServiceNovoLayout
        Dim relatorio = New Relatorios.Alunos.EB004b.Relatorio(New Relatorios.Alunos.EB004.Construtor With {
            .IDRelatorio = Me.NomeReduzidoRelatorio,
            .AnoLetivo = dto.MySession.AnoLectivo.Texto,
            .EducadoraTitulo = "Educador(a)",
            .Turma = oT.DaNomeTurmaComAno(pkTurma, True),
            .Escola = escService.DaNomeEscolaPelaTurma(pkTurma),
            .Educadora = oT2.DaNomeDT(pkTurma)})

        Dim SE As New InovarServices.EnsinoBasico.Impressao.EB004
        Dim dt As DataTable = SE.Listar(pkTurma, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.NumPautaTurmaProcesso, dia)
        Dim data = dt.ToTypedList(Of Relatorios.Alunos.EB004.Formula)
        Dim ordered = From l In data Order By l.AnoLetivo
        If agruparPorIdade Then
            ordered = From l In data Order By l.Idade
        End If
        Dim oUtilService As New InovarServices.EnsinoBasico.UtilService()

        If dto.MyApp.Config.NumPautaTurmaProcesso Then
            relatorio.AddSource(ordered.ThenBy(Function(l) l.NomeAluno))
        Else
            relatorio.AddSource(ordered.ThenBy(Function(l) oUtilService.CInteger(l.NMatricula)))
        End If

        relatorio.SetToReport()
        Me.AddPage(relatorio, tipo, False)

        Dim idAlunoIdMatricula As List(Of IdsAlunoMatricula) = New List(Of IdsAlunoMatricula) From {}
        For Each row As DataRow In dt.Rows()
            ' FK_Matricula defaults to 0. If every row yields 0, SaveRGPDLog logs only the student
            ' birth-date field, just as the base report does.
            idAlunoIdMatricula.Add(New IdsAlunoMatricula(row.Try("FK_Aluno", 0), row.Try("FK_Matricula", 0)))
        Next
        SaveRGPDLog(idAlunoIdMatricula, _ip, "InovarAlunos", _vista, _entUtilizador)
    End Sub

End Class
