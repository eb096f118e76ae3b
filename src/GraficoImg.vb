' Prints or exports the chart currently held in SessionHelperGraficosTelerik as a report button. A
' click checks that a chart stream exists and then opens JEscolheOpcoesGraficos, which calls back
' into Imprime with the chosen formats. Excel goes through ExportadorDeGraficosHelper. Any other
' format places the chart image in a one-row table and fills the EB070b_Graficos Crystal report
' with school header data. The _send field chooses between downloading the export and keeping it
' in _pdf while publishing an ImprimeRelatorio message. Print sets _send for a single click only.
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports i9.Library.Extensions.ObjectExtensions
Imports InovarServices
Imports System.Collections.Generic
Imports InovarMais.Considera.BaseElements
Imports InovarMais.Considera.ReportBaseElements

Public Class GraficoImg
    Inherits InovarMais.Core.Web.UserControlBase
    Implements IAmReportButton


#Region "Fields"
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Set only by the constructor and passed unchanged to GetExcelByteArray.
    ''' </summary>
    Dim _ignoraFiltroZeros As Boolean = False
#End Region

    Public Sub New(Optional ByVal ignoraFiltroZeros As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _ignoraFiltroZeros = ignoraFiltroZeros

    End Sub

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ToolTip1.GetToolTip(Me.btPrint)
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.btPrint.Text
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Try
            Me.btPrint.PerformClick()
        Finally
            ' Finally restores True even if the click handler throws, so later plain clicks
            ' download.
            Me._send = True
        End Try
    End Sub
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _enum In [Enum].GetValues(GetType(ReportDataNeeded))
                result(_enum) = False
            Next
            Return result
        End Get
    End Property

    Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click


        ' The options dialog opens only when there is a chart stream to print; otherwise a warning
        ' is shown and nothing is exported.
        If Not SessionHelperGraficosTelerik.CurrentChartStream Is Nothing Then
            Dim form As New JEscolheOpcoesGraficos() With {
                .Imprime = AddressOf Me.Imprime
            }

            form.ShowDialog()
        Else
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Return
        End If


    End Sub

    Private Sub GeraExcel()

        Dim exportador As New ExportadorDeGraficosHelper()

        Dim byteArray = exportador.GetExcelByteArray(_ignoraFiltroZeros)

        ' A Nothing result means the exporter found no data, so the user is warned and no file is
        ' sent.
        If byteArray Is Nothing Then
            MyMsg.W("Não existem dados para serem exportados.")
            Return
        End If

        Me.SendFile(byteArray, exportador.GetNomeExcel, InovarMais.Core.Shared.DownloadContentType.Excel)

    End Sub

    Private Sub Imprime(pdf As Boolean, word As Boolean, excel As Boolean)

        ' The wait cursor is restored at the end of both branches.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor


        If excel Then

            Me.GeraExcel()

        Else

            Dim dt As New DataTable
            Dim ssw = SessionHelper.GetFromSession()
            Dim appw = ApplicationHelper.GetFromApplication()

            ' The report's main table gets one Byte() column, Imagem, with a single row holding
            ' the chart stream bytes.
            dt.Columns.Add("Imagem", GetType(Byte()))

            dt.Rows.Add(SessionHelperGraficosTelerik.CurrentChartStream)

            dt.AcceptChanges()

            Dim nomeEscolaAImprimir As String = ssw.Report.Reporting_Nome_Escola_Seleciona_Graficos
            ' A school key of -1 clears the school name, so the report prints no school line.
            If ssw.Fk_EscolaEscolhidaParaGraficos = -1 Then nomeEscolaAImprimir = ""

            Using rpt As New EB070b_Graficos

                ' The Logo subreport is reached by name and takes the application logo as its data
                ' source.
                rpt.Subreports("Logo").Database.Tables(0).SetDataSource(appw.Logo)

                rpt.Subreports("Logo").DataDefinition.FormulaFields("NomeEscola").Text = appw.Escola.NomeImpressao.ToCrystal(True)
                rpt.DataDefinition.FormulaFields("TituloReport").Text = SessionHelperGraficosTelerik.CurrentChartTitle.ToCrystal(True)

                rpt.DataDefinition.FormulaFields("NomeDaEscola").Text = nomeEscolaAImprimir.ToCrystal(True)

                rpt.Database.Tables(0).SetDataSource(dt)

                'Subreport 2
                rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Grafico'"
                ' Subreport index 1 carries the school contact block: address with postal code,
                ' phone, fax and email.
                rpt.Subreports(1).DataDefinition.FormulaFields("MoradaEscola").Text = (appw.Escola.Morada + " - " + appw.Escola.CodigoPostal).ToCrystal(True)
                rpt.Subreports(1).DataDefinition.FormulaFields("TelEscola").Text = appw.Escola.Telefone.ToCrystal(True)
                rpt.Subreports(1).DataDefinition.FormulaFields("FaxEscola").Text = appw.Escola.Fax.ToCrystal(True)
                rpt.Subreports(1).DataDefinition.FormulaFields("EmailEscola").Text = appw.Escola.Email.ToCrystal(True)

                If _send Then

                    Dim docName As String = ""
                    ' Pdf is the default type. A Word choice switches the name and the type. The
                    ' pdf check runs last, so if both flags are true the name ends in .pdf while
                    ' docType stays Word.
                    Dim docType As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.Pdf

                    If word Then
                        docName = Me.NomeReduzidoRelatorio & ".doc"
                        docType = InovarMais.Core.Shared.DownloadContentType.Word
                    End If
                    If pdf Then
                        docName = Me.NomeReduzidoRelatorio & ".pdf"
                    End If


                    ' ToCrystalFormat turns the download type into the matching Crystal export
                    ' format, so the file content follows docType.
                    Me.SendFile(rpt.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(docType)), docName, docType)

                Else

                    ' With _send False, a Word choice exports Word, and anything else exports PDF.
                    If word Then
                        Me._pdf = rpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows).ToByteArray(8192)
                    Else
                        Me._pdf = rpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat).ToByteArray(8192)
                    End If

                    ' The message carries the session id, the exported bytes, the short name, and
                    ' an extension and content type derived from the same word flag as the export
                    ' above.
                    Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Me._pdf, Me.NomeReduzidoRelatorio, If(word, ".doc", ".pdf"), If(word, InovarMais.Core.Shared.DownloadContentType.Word, InovarMais.Core.Shared.DownloadContentType.Pdf)))

                End If

                ' The report is closed before the Using block disposes it.
                rpt.Close()

            End Using

        End If

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default


    End Sub
End Class
