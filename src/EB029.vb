' Produces the diploma-request form ("Requisição do Diploma de Curso") for the selected student as
' a Crystal Reports PDF. Print checks that a student is selected and that a year of completing the
' 3rd cycle or CEF exists. It then records RGPD caller data and hands off to ImprimeMapa029.
' ImprimeMapa029 fills the report formulas from student, address and class data, then either
' downloads the PDF or stores it in PDF and publishes it. Finally it logs the birth-date access.
Imports MembershipRolesProfiles.RGPD
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Relatorios.Alunos
Imports InovarServices.EnsinoBasico
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions

Public Class EB029
    Inherits ButtonReport
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB029")
        ButtonToolTip = "Requisição do Diploma de Curso"

        SetActionToPrintClick(Sub() Print())
    End Sub


    ''' <summary>
    ''' True downloads the file. False keeps the bytes in _pdf and publishes them. Print(send)
    ''' overwrites the value, and it stays for later calls.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf() As Byte

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v In [Enum].GetValues(GetType(ReportDataNeeded))
                d(v) = False
            Next
            ' Only Aluno is required; every other ReportDataNeeded key is present with False.
            d(ReportDataNeeded.Aluno) = True
            Return d
        End Get
    End Property

    Private Sub Print()
        Dim myS As SessionHelper = SessionHelper.GetFromSession

        ' Zero means no student is selected in the report context.
        If myS.Report.FK_Aluno = 0 Then
            MyMsg.W("Não selecionou o(a) Aluno(a).")
            Exit Sub
        End If

        'Verifica em que ano lectivo o aluno concluiu o 3º ciclo
        Dim kv = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService().VerificaQuandoAlunoTerminou3CicloOuCEF(myS.Report.FK_Aluno)
        'msg
        If kv.Key = 0 AndAlso kv.Value = True Then MyMsg.W("Aluno(a) ainda não concluiu o CEF.") : Exit Sub
        ' kv.Key is the concluding school year, or 0 when none is found. kv.Value picks the
        ' message: True for CEF, False for the 3rd cycle. Either message ends the print.
        If kv.Key = 0 AndAlso kv.Value = False Then MyMsg.W("Aluno(a) ainda não concluiu o 3º Ciclo do Ensino Básico.") : Exit Sub

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"

        ' kv.Key becomes the conclusion year printed on the form.
        ImprimeMapa029(myS.Report.FK_Aluno, kv.Key)
    End Sub

    Private Sub ImprimeMapa029(pkAluno As Integer, anoLectivoConclusao As Integer)
        ' The wait cursor goes back to Default only after the Using block completes.
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim u = New InovarServices.GLOBAL_.UtilService()
        Dim asrv = New InovarServices.GLOBAL_.AlunoService()
        Dim escService = New InovarServices.GLOBAL_.EscolaService
        Dim md = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(pkAluno)

        Dim rep = New DTOReport
        Using rpt_29 As New EB029_RequerimentoDiploma
            Dim m = New InovarDal.DALIDENT.IdentAluno(pkAluno)
            Dim listaAnos = asrv.DaAnoTurmaAluno(pkAluno, rep.MySession.AnoLectivo.Inteiro)
            Dim Anos As String = ""
            Dim Niveis As String = ""
            Dim pkTurma As Integer = 0
            ' Each entry is "#"-separated. Field 0 accumulates into Anos and field 1 into Niveis,
            ' joined by " / ": first fields 7 then 8 give "7 / 8". pkTurma keeps the last entry's
            ' field 2, or stays 0 when the list is empty.
            For n = 0 To listaAnos.Count - 1
                Dim strS() = Split(listaAnos(n), "#")
                If Trim(Anos) = "" Then Anos = strS(0) Else Anos = Anos & " / " & strS(0)
                If Trim(Niveis) = "" Then Niveis = strS(1) Else Niveis = Niveis & " / " & strS(1)
                pkTurma = CInt(strS(2))
                Dim dataTurma As Integer = CInt(strS(3))
            Next
            ' The final class key drives the school name and the later lookups.
            Dim t1 = New InovarDal.DALENSINOBASICO.Turma(pkTurma)

            Dim escola = New InovarDal.DALIDENT.EscolasAgrupamento(t1.Fk_Escola)
            If Not escola.IsNew Then
                Dim NomeEscola = escola.NomeEscola
            End If

            'SET DTO
            rep.FillHeader(rpt_29.Subreports(0))
            'set formulas
            rpt_29.SetFormula("Escola", escService.DaNomeEscolaPelaTurma(pkTurma))
            rpt_29.SetFormula("NomeAluno", m.Nome)
            rpt_29.SetFormula("NomePai", m.Pai)
            rpt_29.SetFormula("NomeMae", m.Mae)
            rpt_29.SetFormula("DataNascimento", CStr(m.Nascimento))
            rpt_29.SetFormula("Freguesia", md.Naturalidade.Freguesia)
            rpt_29.SetFormula("Concelho", md.Naturalidade.Concelho)
            ' Printed as the concluding year and the next one, so a key k gives "k/k+1".
            rpt_29.SetFormula("AnoLectivo_Conclusao", anoLectivoConclusao & "/" & (anoLectivoConclusao + 1))
            rpt_29.SetFormula("NumProcesso", CStr(m.NumeroProcesso))
            rpt_29.SetFormula("Local", UtilsNewLayout.GetLocalidadeEscola())
            rpt_29.SetFormula("Data ", Utils.ConstroiDataExtenso(Now, False))
            rpt_29.SetFormula("DataDespacho", CStr(Now.Date))
            rpt_29.SetFormula("Estrangeiro", md.Naturalidade.Estrangeiro)
            rpt_29.SetFormula("Naturalidade", md.Naturalidade.NaturalidadePais)
            rpt_29.SetFormula("Cargo", ApplicationHelper.GetFromApplication.Escola.TipoOrgaoGestao)
            ' Header and footer go into subreports 0 and 1, so the report layout must keep that
            ' order.
            rep.FillFooter(rpt_29.Subreports(1), NomeReduzidoRelatorio)

            ' Either downloads the PDF now, or exports the bytes into _pdf with an 8192 buffer and
            ' announces them on Bus with a .pdf extension.
            If _send Then
                SendFile(rpt_29.ExportToStream(DownloadContentType.pdf.ToCrystalFormat()), $"{NomeReduzidoRelatorio}.pdf", DownloadContentType.pdf)
            Else
                _pdf = rpt_29.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray(8192)
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, ".pdf", DownloadContentType.pdf))
            End If

            Dim ents = RGPD_Helper.BuildLog_Aluno(_ip, _vista, m, _entUtilizador)
            ' The log marks birth date as the sensitive detail, matching the DataNascimento
            ' formula set above.
            ents.Detalhes = {"Data de nascimento"}.ToList
            RGPD_Helper.SaveRGPDLog(ents)
            rpt_29.Close()
        End Using
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    Private _ip As String
    Private _vista As String
    Private _entUtilizador As RGPD_LOG_Entidade


End Class
