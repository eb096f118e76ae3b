' Builds two printable regulation documents for the current school, one from its FCT regulation
' list and one from its PAP regulation list, as Crystal Reports PDFs. Each button follows the same
' path: a click or `IAmReportButton.Print(send)` reaches the private `Print`, which opens the
' `PrePrint` dialog, and that dialog calls back into `FazReport` with the user's choice.
' `FazReport` loads the clauses into a `DataTable`, and fills the header and footer formula fields
' from `ApplicationHelper`. It then exports to PDF and either downloads the file or publishes it
' on the bus. The `_send` field carries the delivery choice from `Print(send)` into `FazReport`
' and is set back to True afterwards.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarAlunos.Relatorios.Crystal
Imports InovarServices
Imports ServiceStack.OrmLite
Imports InovarDestaques
Imports ServiceStack
Imports InovarAlunos.Commons

Public Class P058b
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Read by `FazReport`: True downloads the PDF to the browser, False publishes it as an
    ''' `ImprimeRelatorio` message. It starts as True so a plain button click downloads the file.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Supplies the FCT regulation list that `FazReport` turns into report rows.
    ''' </summary>
    Dim ServicoEscola As New InovarProfissionalDAL.DAL.EscolaService
    Dim ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P058b"

        ' The visible label is looked up by menu name, with the button code passed for both of the
        ' remaining arguments.
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Regulamento FCT"
        ' Registers `Print` as the click action, so a click goes through the `PrePrint` dialog and
        ' then into `FazReport`.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Entry point for callers that choose how the PDF is delivered. The flag is set only for this
    ''' call and then restored to True, so later clicks download again.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every `ReportDataNeeded` value maps to False. The report uses only school-wide data, so
    ''' callers need not supply a selected student or class.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each reportData As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(reportData) = False
            Next
            Return toReturn
        End Get
    End Property

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Holds the bytes of the last successful export. It stays Nothing, or keeps an older result,
    ''' when `FazReport` returns early on an empty list.
    ''' </summary>
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Dim _pdf As Byte()

    ''' <summary>
    ''' Opens the pre-print dialog with the `FolhaEmBrancoSeparar` option and no extra arguments.
    ''' `FazReport` receives the user's choice in `PrePrintDTO`.
    ''' </summary>
    Private Sub Print()
        PrePrint.Open(AddressOf FazReport, Tuple.Create(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {}))
    End Sub

    ''' <summary>
    ''' The three string columns form the report's main table. `Rows.Add` below passes values in the
    ''' same order: Clausula, Descricao, Titulo.
    ''' </summary>
    Private Sub FazReport(data As PrePrintDTO)
        Dim dtNenhumAluno As New DataTable
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        dtNenhumAluno.Columns.Add("Clausula", GetType(String))
        dtNenhumAluno.Columns.Add("Descricao", GetType(String))
        dtNenhumAluno.Columns.Add("Titulo", GetType(String))
        dtNenhumAluno.AcceptChanges()

        ' Adds one row per regulation of the current school, and commits each row with
        ' `AcceptChanges` as it is added.
        For Each objregulamento As InovarProfissionalDAL.DALDTOs.DTORegulamentoFCT In ServicoEscola.DaListaRegulamentosFCT(ApplicationHelper.GetFromApplication.Escola.ID)
            dtNenhumAluno.Rows.Add({objregulamento.Clausula_Contrato, objregulamento.Descricao_Clausula, objregulamento.Titulo_Clausula})
            dtNenhumAluno.AcceptChanges()
        Next

        ' With no regulations, the cursor is reset before the warning and nothing is exported or
        ' sent.
        If dtNenhumAluno.Rows.Count = 0 Then
            Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")
            Return
        End If

        Dim appHelper = ApplicationHelper.GetFromApplication()

        ' The `Using` block disposes the report object once the PDF has been exported and
        ' delivered.
        Using report As New P058b_Regulamento_FCT
            ' Formula text is wrapped in single quotes so Crystal reads it as a string literal;
            ' the school name goes through `FazTexto` before quoting.
            report.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.NomeImpressao) & "'"


            report.Database.Tables(0).SetDataSource(dtNenhumAluno)
            ' Both subreports receive the same logo table from the application helper.
            report.Subreports.Item(0).Database.Tables(0).SetDataSource(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            report.Subreports.Item(1).Database.Tables(0).SetDataSource(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable)

            report.DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.NomeImpressao) & "'"
            report.DataDefinition.FormulaFields.Item("MoradaEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.Morada) & "'"
            report.DataDefinition.FormulaFields.Item("Cod_Postal_Escola").Text = "'" & appHelper.Escola_Profissional.CodigoPostal & "'"
            report.DataDefinition.FormulaFields.Item("RepresentanteEscola").Text = "'" & appHelper.Escola.NomeOrgaoGestao & "'"
            report.DataDefinition.FormulaFields.Item("Cargo_RepresentanteEscola").Text = "'" & appHelper.Escola.TipoOrgaoGestao & "'"
            report.DataDefinition.FormulaFields.Item("Localidade").Text = "'" & appHelper.Escola_Profissional.EscolaConcelhoFreguesiaImprimir & "'"
            ' The date is printed as a blank pattern to be filled in by hand.
            report.DataDefinition.FormulaFields.Item("Data").Text = "'___ /___ /_____'"

            report.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P058b'"
            report.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(appHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & appHelper.Config_profissional.NomeEmpresaNosRelatorios & "'"
            ' Unlike the other fields, this value is not quoted, so it is passed as a formula
            ' expression; `& ""` turns it into a string.
            report.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = appHelper.Config_profissional.MostraLicencaNosRelatorios & ""

            ' The PDF bytes are stored before delivery, so the `PDF` property holds them on both
            ' delivery paths.
            _pdf = Export(report, InovarMais.Core.Shared.DownloadContentType.PDF).ToByteArray
            ' Download goes through `SendFileWithFilename` with the report and the dialog's
            ' blank-sheet choice. Otherwise the stored bytes are published with the session id,
            ' base name and extension.
            If _send Then SendFileWithFilename(report, "Regulamento_FCT.pdf", InovarMais.Core.Shared.DownloadContentType.PDF, data.FolhaEmBrancoSeparar) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Regulamento_FCT", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        End Using

        ' Reached only after a successful export. The empty-list branch resets the cursor on its
        ' own.
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub
End Class

''' <summary>
''' Same flow and members as `P058b`, but the rows come from the school's PAP regulation list and
''' the labels and file names differ.
''' </summary>
Public Class P058c
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True
    Dim ServicoEscola As New InovarProfissionalDAL.DAL.EscolaService
    Dim ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P058c"

        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Regulamento PAP"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each reportData As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(reportData) = False
            Next
            Return toReturn
        End Get
    End Property

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Dim _pdf As Byte()

    Private Sub Print()
        PrePrint.Open(AddressOf FazReport, Tuple.Create(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {}))
    End Sub

    Private Sub FazReport(data As PrePrintDTO)
        Dim dtNenhumAluno As New DataTable
        ' The application helper is fetched before the loop here, because the school ID for the
        ' PAP lookup comes from it.
        Dim appHelper = ApplicationHelper.GetFromApplication()
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        dtNenhumAluno.Columns.Add("Clausula", GetType(String))
        dtNenhumAluno.Columns.Add("Descricao", GetType(String))
        dtNenhumAluno.Columns.Add("Titulo", GetType(String))
        dtNenhumAluno.AcceptChanges()

        ' PAP regulations arrive as the same DTO type used for FCT, so the column mapping is
        ' identical.
        For Each objregulamento As InovarProfissionalDAL.DALDTOs.DTORegulamentoFCT In ServicoEscola.DaListaRegulamentosPAP(appHelper.Escola.ID)
            dtNenhumAluno.Rows.Add({objregulamento.Clausula_Contrato, objregulamento.Descricao_Clausula, objregulamento.Titulo_Clausula})
            dtNenhumAluno.AcceptChanges()
        Next

        If dtNenhumAluno.Rows.Count = 0 Then
            Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")
            Return
        End If


        Using report As New P058c_Regulamento_PAP
            report.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.NomeImpressao) & "'"
            report.Database.Tables(0).SetDataSource(dtNenhumAluno)
            report.Subreports.Item(0).Database.Tables(0).SetDataSource(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            report.Subreports.Item(1).Database.Tables(0).SetDataSource(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable)

            report.DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.NomeImpressao) & "'"
            report.DataDefinition.FormulaFields.Item("MoradaEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.Morada) & "'"
            report.DataDefinition.FormulaFields.Item("Cod_Postal_Escola").Text = "'" & appHelper.Escola_Profissional.CodigoPostal & "'"
            report.DataDefinition.FormulaFields.Item("RepresentanteEscola").Text = "'" & appHelper.Escola.NomeOrgaoGestao & "'"
            report.DataDefinition.FormulaFields.Item("Cargo_RepresentanteEscola").Text = "'" & appHelper.Escola.TipoOrgaoGestao & "'"
            report.DataDefinition.FormulaFields.Item("Localidade").Text = "'" & appHelper.Escola_Profissional.EscolaConcelhoFreguesiaImprimir & "'"
            report.DataDefinition.FormulaFields.Item("Data").Text = "'___ /___ /_____'"
            ' Footer model code printed on the document.
            report.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P058c'"

            report.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(appHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & appHelper.Config_profissional.NomeEmpresaNosRelatorios & "'"
            report.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = appHelper.Config_profissional.MostraLicencaNosRelatorios & ""

            _pdf = Export(report, InovarMais.Core.Shared.DownloadContentType.PDF).ToByteArray
            ' Same delivery rule as `_send` describes, with `Regulamento_PAP` as the file name.
            If _send Then SendFileWithFilename(report, "Regulamento_PAP.pdf", InovarMais.Core.Shared.DownloadContentType.PDF, data.FolhaEmBrancoSeparar) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Regulamento_PAP", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        End Using

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub
End Class
