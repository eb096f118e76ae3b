' A Crystal Reports button lists the course directors of the current school and school year for
' professional education. Print queries ImpressoesService for the data table and binds it to the
' main report, binds the school logos to its first two subreports, fills formula fields with the
' school name, year and licensing text, and exports to PDF. The bytes are kept in _pdf and then
' either sent as a download or published on the bus for later printing, depending on _send.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarServices.CrystalReportsExtensions

' ReSharper disable once CheckNamespace
''' <summary>
''' Prints the list of course directors for the school and school year through Crystal Reports.
''' </summary>
Public Class P106 : Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Private _send As Boolean = True

    Dim _pdf As Byte()
    ''' <summary>
    ''' Indica se deve enviar para download (normal)
    ''' Ou guarda para publicar mais tarde (apenas certificação)
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        ' Restoring the default means later button clicks download again, whatever the last call
        ' requested.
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
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each d As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(d) = False
            Next

            Return needed
        End Get

    End Property
    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoProfissional}
        End Get
    End Property


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Dim ServicoImpressoes As New ImpressoesService()
    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P106"
        ButtonText = (New EscolaService()).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P106")
        ButtonToolTip = "Relação de diretores de curso"
        SetActionToPrintClick(AddressOf Print)

    End Sub

    Private Sub Print()

        Cursor = Cursors.WaitCursor
        Dim s As SessionHelper = SessionHelper.GetFromSession()
        Dim h As ApplicationHelper = ApplicationHelper.GetFromApplication()
        ' The school id, the full school year and the AnoCurricular123 setting select the rows.
        Dim dt = ServicoImpressoes.ImprimirMapa106(h.Escola.ID, s.AnoLectivoProfissional.AnoLectivoInteiro, h.Config_profissional.AnoCurricular123)
        ' With no rows the cursor is reset before the warning, since the reset at the end is
        ' skipped; _pdf keeps any earlier value.
        If dt.Rows.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' Using disposes the report document after export, including when an exception is thrown.
        Using r As New P106_RelacaoDeDirectoresDeCurso
            r.Database.Tables.Item(0).SetDataSource(dt)
            ' Both subreports read the same logo table; they are addressed by index, so their
            ' order in the report definition matters.
            r.Subreports.Item(0).Database.Tables.Item(0).SetDataSource(h.Escola_Profissional.LogotiposRelatoriosDataTable)
            r.Subreports.Item(1).Database.Tables.Item(0).SetDataSource(h.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Formula texts are Crystal formula source, so string values are wrapped in single
            ' quotes to become string literals.
            r.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(h.Escola_Profissional.NomeImpressao) & "'"
            r.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & s.AnoLectivoProfissional.AnoLectivoTexto & "'"
            r.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P106'"
            r.Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            r.Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & UtilsProfissional.FazTexto(h.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' No quotes here: the Boolean becomes True or False, which Crystal reads as a boolean
            ' literal.
            r.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = h.Config_profissional.MostraLicencaNosRelatorios & ""
            _pdf = r.ExportToStream(DownloadContentType.PDF.ToCrystalFormat()).ToByteArray
            ' Download uses the file name Relacao_DC.pdf; otherwise an ImprimeRelatorio message
            ' carries the session id and the bytes for later publishing.
            If _send Then SendFile(_pdf, "Relacao_DC.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Relacao_DC", ".pdf", DownloadContentType.PDF))
        End Using


        Cursor = Cursors.Default

    End Sub


End Class
