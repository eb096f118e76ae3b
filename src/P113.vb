' Builds a Crystal Reports PDF on disciplinary monitoring for the class stored in the session's
' report settings. The PDF is then either sent as a download or published on the message bus. The
' public Print(send) sets the delivery flag, runs the private Print, and restores the flag. The
' private Print fills the header, formula fields, data tables and footer, then exports the report
' into _pdf. The button is offered only for the professional teaching level.
Imports InovarProfissionalDAL.DAL
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web

Public Class P113
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P113"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Monitorização indisciplina"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' True sends the PDF as a file download and False publishes it on the bus; it defaults to
    ''' True.
    ''' </summary>
    Dim _send As Boolean = True
    Private _pdf As Byte()

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        ' The flag is changed only for this call, and setting it back to True afterwards keeps
        ' later runs on the download path.
        _send = send
        Print()
        _send = True
    End Sub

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

    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Generic.Dictionary(Of ReportDataNeeded, Boolean)

            ' Every value of ReportDataNeeded is mapped to False, so the report declares that it
            ' needs none of this data; new enum members are covered without changes here.
            For Each foo As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(foo) = False
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                NivelEnsino.Profissional
            }
        End Get
    End Property

    ''' <summary>
    ''' This is Nothing until Print has run, and after that it holds the bytes of the most recent
    ''' export.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim sessao = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication()

        Dim cService = New InovarProfissionalDAL.DAL.CursoService
        Dim tService = New InovarProfissionalDAL.DAL.TurmaService

        ' This object, built from the class key, supplies all three data tables and also the
        ' student count.
        Dim profissionalReport = New InovarProfissionalDAL.Impressao.P113(sessao.Report.FK_Turma)

        Dim nomeTurma As String = tService.DaNomeDaTurma(sessao.Report.FK_Turma, application.Config_profissional.AnoCurricular123)
        Dim anoTurma As String = tService.DaAnoDaTurmas(sessao.Report.FK_Turma)

        Using cr As New P113_MonitorizacaoIndisciplina
            'Get First Page - Cabeçalho
            Dim subRPT As ReportDocument = cr.Subreports(0)
            FillHeader(subRPT) 'Preenche Logo e Nome Escola
            ' Formula text is wrapped in single quotes so that Crystal reads it as a string
            ' literal; for example, Observacoes gets the empty literal ''.
            cr.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            cr.DataDefinition.FormulaFields("Turma").Text = "'" & UtilsProfissional.FazTexto(nomeTurma) & "'"
            ' The count is the number of rows in AlunosEnvolvidos, so 3 rows gives the formula
            ' text '3'.
            cr.DataDefinition.FormulaFields("NumAlunosComOcorrenciasDisciplinares").Text = "'" & profissionalReport.AlunosEnvolvidos.Rows.Count.ToString & "'"
            cr.DataDefinition.FormulaFields("Escola").Text = "'" & UtilsProfissional.FazTexto(application.Escola_Profissional.NomeImpressao) & "'"
            cr.DataDefinition.FormulaFields("Observacoes").Text = "''"


            'DataSource
            cr.Database.Tables(0).SetDataSource(profissionalReport.ProcessosDisciplinares)
            ' The subreports are looked up by name, so "sub1" and "sub2" must match the names in
            ' the report design.
            cr.Subreports("sub1").Database.Tables(0).SetDataSource(profissionalReport.PemasDisciplinares)
            cr.Subreports("sub2").Database.Tables(0).SetDataSource(profissionalReport.AlunosEnvolvidos)

            'Get Last Page - Rodapé
            subRPT = cr.Subreports("Sub_EB_rodape_A4_vertical_3.rpt")
            FillFooter(subRPT, Me.NomeReduzidoRelatorio)
            ' _pdf is replaced before delivery, so the PDF property holds this run's output
            ' whichever path is taken.
            _pdf = cr.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray
            If _send Then SendFile(_pdf, "MonitorizacaoIndisciplina.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "MonitorizacaoIndisciplina", ".pdf", DownloadContentType.Pdf))
        End Using
    End Sub

    Sub FillFooter(ByRef subRPT As ReportDocument, modname As String)
        Dim application = ApplicationHelper.GetFromApplication()
        'Rodapé
        subRPT.DataDefinition.FormulaFields("NomeMod").Text = "'" & modname & "'"
        ' Only the address passes through FazTexto, while the phone, fax and email values are
        ' inserted as they are.
        subRPT.DataDefinition.FormulaFields("MoradaEscola").Text = "'" & UtilsProfissional.FazTexto(application.Escola_Profissional.Morada) & "'"
        subRPT.DataDefinition.FormulaFields("TelEscola").Text = "'" & application.Escola_Profissional.Telefone & "'"
        subRPT.DataDefinition.FormulaFields("FaxEscola").Text = "'" & application.Escola_Profissional.Fax & "'"
        subRPT.DataDefinition.FormulaFields("EmailEscola").Text = "'" & application.Escola_Profissional.Email & "'"
    End Sub

    Sub FillHeader(ByRef subRPT As ReportDocument)
        ' The header subreport gets the school's logo table as its data and the school's print
        ' name as a formula.
        subRPT.Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
        subRPT.DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
    End Sub
End Class
