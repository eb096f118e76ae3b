' Issues the request form for a certificate of qualifications for the student selected in the
' session. Print checks that a student is selected and that the student has finished the third
' cycle or the CEF track. If not, it warns and stops; otherwise it records who is asking and from
' where, and then GenerateReport builds and publishes the PDF. Because the form shows personal
' data, GenerateReport finishes by writing a data-protection access log for the birth date, using
' the user, IP and view name captured in Print.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports Relatorios.Alunos
Imports InovarDal.Dal
Imports InovarMais.Core.Extensions
Imports System.Windows.Forms
Imports InovarServices
Imports i9.Services
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports MembershipRolesProfiles
Imports InovarMais.Core.Shared

Imports InovarMais.Core.Web.Extensions.UI

Public Class EB147
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' These are set in Print just before GenerateReport and read by SaveRGPDLog, so they describe
    ''' the request that produced the current PDF.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Only Aluno is turned on, since Print reads the selected student from the session.
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim reportNeeds As ReportDataNeeded = val
                res(reportNeeds) = False
            Next
            res(ReportDataNeeded.Aluno) = True
            Return res
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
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
        Me._send = send
        Print()
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB147")
        ButtonToolTip = "Requisição do Certificado de Habilitações"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Dim sessao = SessionHelper.GetFromSession

        ' An FK_Aluno of 0 means no student was chosen, so nothing is generated.
        If sessao.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        ' The returned pair holds the school year of conclusion in Key, which is 0 when the
        ' student has not concluded. Value tells whether the student is on the CEF track, and it
        ' selects which warning is shown.
        Dim declaracao = New MatriculasNovoLayoutService().VerificaQuandoAlunoTerminou3CicloOuCEF(sessao.Report.FK_Aluno)

        If declaracao.Key = 0 AndAlso declaracao.Value = True Then
            MyMsg.W("Aluno(a) ainda não concluiu o CEF.")
            Return
        End If

        If declaracao.Key = 0 AndAlso declaracao.Value = False Then
            MyMsg.W("Aluno(a) ainda não concluiu o 3º Ciclo do Ensino Básico.")
            Return
        End If

        ' Captured before generation so that the log written after publishing refers to this user,
        ' this caller IP and this report name.
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' Key is passed on as the year of conclusion, which is used for the school-year text on
        ' the form.
        GenerateReport(sessao.Report.FK_Aluno, declaracao.Key)

    End Sub

    Private Sub GenerateReport(pkAluno As Integer, anoLectivoConslusao As Integer)
        Dim als As New InovarServices.GLOBAL_.AlunoService, serv As New InovarServices.GLOBAL_.EscolaService
        Dim naturalidade = New InovarServices.EnsinoBasico.AlunoService().Get_DadosMoradaNaturalidade(pkAluno)
        Using crystal = New EB147_RequerimentoCertificadoHabilitacoes()
            Dim estudante = New InovarDal.DALIDENT.IdentAluno(pkAluno)
            'Nome de cada ano / turma em que a frequentou o ano
            Dim anosTurmas = als.DaAnoTurmaAluno(pkAluno, SessionHelper.GetFromSession.AnoLectivo.Inteiro)

            Dim anoturmas = String.Empty, turmas = String.Empty, pkTurma As Integer = 0, pkAno As Integer = 0, linha As String()
            ' Each entry is split on "#". Parts 0 and 1 are appended with " / " separators, parts
            ' 2 and 3 are parsed with CInt, and the ids of the last entry win. Example: the
            ' entries "A#B#12#3" and "C#D#15#4" give "A / C", "B / D" and pkTurma 15.
            For i = 0 To anosTurmas.Count - 1
                linha = Split(anosTurmas(i), "#")
                If Trim(anoturmas) = "" Then
                    anoturmas = linha(0)
                Else
                    anoturmas = anoturmas & " / " & linha(0)
                End If
                If Trim(turmas) = "" Then
                    turmas = linha(1)
                Else
                    turmas = turmas & " / " & linha(1)
                End If
                pkTurma = CInt(linha(2))
                pkAno = CInt(linha(3))
            Next

            ' The class id taken from the last entry is used to find the school. With no entries,
            ' pkTurma stays 0.
            Dim turma = New InovarDal.DALENSINOBASICO.Turma(pkTurma)
            Dim escola = New InovarDal.DALIDENT.EscolasAgrupamento(turma.Fk_Escola)
            Dim nomeEscola As String
            ' If the school is not found, nomeEscola stays Nothing.
            If Not escola.IsNew Then nomeEscola = escola.NomeEscola

            Dim param As New DTOReport
            Dim report As New Relatorios.Alunos.EB147.Relatorio
            ' The school year is the year in Key followed by the next year, joined with "/".
            ' Personal fields come from the student record and the birthplace data. The school
            ' name and governing-body type come from the application settings reached through
            ' DTOReport.
            Dim formula = New Relatorios.Alunos.EB147.Formula With {.AnoLetivo_Conclusao = CStr(anoLectivoConslusao) & "/" & CStr(anoLectivoConslusao + 1),
                                                                    .Concelho = naturalidade.Naturalidade.Concelho,
                                                                    .Curso = "3º Ciclo do Ensino Básico",
                                                                    .Data = Utils.ConstroiDataExtenso(Now, False),
                                                                    .DataDespacho = CStr(Now.Date),
                                                                    .DataNascimento = estudante.Nascimento,
                                                                    .Estrangeiro = naturalidade.Naturalidade.Estrangeiro,
                                                                    .Freguesia = naturalidade.Naturalidade.Freguesia,
                                                                    .IDRelatorio = NomeReduzidoRelatorio,
                                                                    .Local = UtilsNewLayout.GetLocalidadeEscola,
                                                                    .Naturalidade = naturalidade.Naturalidade.NaturalidadePais,
                                                                    .NomeAluno = estudante.Nome,
                                                                    .NomeEscola = param.MyApp.Escola.NomeImpressao,
                                                                    .NomeMae = estudante.Mae,
                                                                    .NomePai = estudante.Pai,
                                                                    .NProcesso = estudante.NumeroProcesso,
                                                                    .TipoOrgao = param.MyApp.Escola.TipoOrgaoGestao}

            report.SetToReport(formula)
            ' The form is always published as PDF with a ".pdf" extension, and the access log is
            ' written only after that.
            _pdf = PublishWithFileName(report, _send, DownloadContentType.PDF, ".pdf", Me.NomeReduzidoRelatorio)
            SaveRGPDLog(estudante)
        End Using
    End Sub

    Private Sub SaveRGPDLog(aluno As InovarDal.DALIDENT.IdentAluno)
        ' The log is written only for an existing student record, and the single field logged is
        ' the birth date shown on the form.
        If aluno IsNot Nothing AndAlso Not aluno.IsNew Then
            Dim campos = {"Data de nascimento"}.ToList()
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), campos, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

End Class
