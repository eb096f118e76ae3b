' Builds a per-student exam-registration report as a PDF. Print checks that a student is selected
' in the session and loads that student's subject rows, falling back to a second query when the
' first returns none. It then prints directly or lets the user pick subjects in a multi-choice
' dialog whose callback continues the same flow. Imprime loads the report dataset, fills a Formula
' from it and from the student's identity and birthplace data, publishes the PDF and then writes
' an RGPD access log. The user entity, caller IP and view name are captured in Print before
' publishing, because SaveRGPDLog reads those fields afterwards.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos.EB104

Public Class EB104
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis


#Region "IAmReportButton"

    ''' <summary>
    ''' Defaults to True, so a plain button click publishes with send enabled; the value Print(send)
    ''' sets stays on the instance for later prints.
    ''' </summary>
    Private _send As Boolean = True

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB104")
        ButtonToolTip = "Inscrição para Exames (2º e 3º Ciclo)"
        ' The click action is the private parameterless Print, which starts the whole flow.
        SetActionToPrintClick(AddressOf Print)
    End Sub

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

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic = New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value gets a key set to False first, so the dictionary always
            ' covers the full enum and Aluno is the only True entry.
            For Each neededDataItem As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(neededDataItem) = False
            Next

            dic(ReportDataNeeded.Aluno) = True

            Return dic
        End Get
    End Property

#End Region

    Private Sub Print()
        Dim session = SessionHelper.GetFromSession

        ' An FK_Aluno of 0 means no student is chosen, so the method warns and stops before any
        ' service call.
        If session.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        Dim svcImpressoes = New ImpressoesService()

        Dim ds = svcImpressoes.GetDadosParaMapa104(session.Report.FK_Aluno, 13)
        ' An empty result from the first query is replaced entirely by the second, which is keyed
        ' by the current school year instead.
        If ds.Rows.Count = 0 Then
            ds = svcImpressoes.Mapa104DadosPara6Ano(session.Report.FK_Aluno, session.AnoLectivo.Inteiro)
        End If

        Dim dic As New Dictionary(Of Integer, String)
        For Each row As DataRow In ds.Rows
            ' Entries are keyed by Pk_Disciplina, defaulting to 0, so a repeated key overwrites
            ' the earlier label. For example, a subject named Math with value 4 is labelled "Math
            ' » 4".
            dic(row.Try("Pk_Disciplina", 0)) = String.Concat(row.Try(Of String)("NomeExtenso", ""), " » ", row.Try(Of String)("Valor", ""))
        Next

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' With no subjects the report prints at once with an empty list; otherwise the dialog
        ' invokes Print(data) with only the options the user picked.
        If dic.Count = 0 Then
            Print(dic)
        Else
            Dim frm = New JEscolhe_VariasOpcoes
            frm.EscolheuOpcoes = New Action(Of Dictionary(Of Integer, String))(AddressOf Print)
            frm.PopulateForm(dic, "Disciplinas")
            frm.ShowDialog()
        End If

    End Sub

    Private Sub Print(data As Dictionary(Of Integer, String))
        Dim session = SessionHelper.GetFromSession

        ' Only the subject keys go on to the report query, and the display labels are dropped.
        Imprime(session.Report.FK_Aluno, data.Keys.ToList)
    End Sub

    Private Sub Imprime(pkAluno As Integer,
                              pksDisciplinas As List(Of Integer))

        Using ds = New ImpressoesService().ImprimeMapa104(pkAluno, SessionHelper.GetFromSession.AnoLectivo.Inteiro, pksDisciplinas)

            Dim alunoIDENT = New IdentAluno(pkAluno)
            Dim alunoES = New AlunoService().Get_DadosMoradaNaturalidade(pkAluno)

            Dim constr As New Construtor() With {
                .Escola = ApplicationHelper.GetFromApplication().Escola.NomeImpressao,
                .IDRelatorio = NomeReduzidoRelatorio}

            Using report As New Global.Relatorios.Alunos.EB104.Relatorio(constr)

                ' The code assumes the Transita table has at least one row; its Ano and Transita
                ' columns fill the formula.
                Dim row = ds.Tables("Transita").Rows(0)

                Dim basco6AnoEntities As List(Of Formula.Disciplina) = ds.Tables("Disciplina").ToTypedList(Of Formula.Disciplina)

                Dim dadosFormula As New Formula() With {
                    .Ano = CStr(row("Ano")),
                    .Concelho = alunoES.Naturalidade.Concelho,
                    .DataNascimento = alunoIDENT.Nascimento.To_ddmmyyyy_ZeroPadded,
                    .Disciplinas = basco6AnoEntities,
                    .Estrangeiro = alunoES.Naturalidade.Estrangeiro,
                    .Freguesia = alunoES.Naturalidade.Freguesia,
                    .IDRelatorio = NomeReduzidoRelatorio,
                    .Naturalidade = alunoES.Naturalidade.NaturalidadePais,
                    .NomeAluno = alunoIDENT.Nome,
                    .NomeMae = alunoIDENT.Mae,
                    .NomePai = alunoIDENT.Pai,
                    .NumDoc = alunoIDENT.OutroDocIdent,
                    .Transita = CBool(row("Transita"))
                }

                report.SetToReport(dadosFormula)

                ' The published bytes are kept in _pdf so the PDF property returns the most recent
                ' output.
                _pdf = PublishWithFileName(report, _send, DownloadContentType.pdf, ".pdf", NomeReduzidoRelatorio)

                ' The access log is written only after publishing returns, while the dataset and
                ' report are still open.
                SaveRGPDLog(alunoIDENT)

            End Using
        End Using
    End Sub

#Region "RGPD"

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    Private Sub SaveRGPDLog(aluno As IdentAluno)
        ' No log entry is written for a missing student or one whose IsNew is set.
        If aluno Is Nothing OrElse aluno.IsNew Then
            Return
        End If

        ' These labels name the sensitive fields the report exposes, matching DataNascimento and
        ' NumDoc in the formula.
        Dim indices = {"Data de nascimento",
                        "Doc. Ident"}

        Dim log = RGPD_Helper.BuildLog(_ip,
                           _vista,
                           InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno),
                           indices.ToList,
                            _entUtilizador)
        RGPD_Helper.SaveRGPDLog(log)

    End Sub

#End Region

End Class
