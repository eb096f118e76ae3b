' Writes the session's QTU3 map DataTable to an Excel .xls stream, then downloads it or saves the
' bytes for PDF depending on _send. Print sets _send, clicks the button synchronously and restores
' _send to True, so direct clicks always download.
Imports System.IO
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports System.Windows.Forms
Imports i9.Services
Public Class EXQTU3
   Inherits UserControlBase
   Implements IAmReportButton
#Region "Globals"
   Dim _send As Boolean = True
   Dim _pdf As Byte()
#End Region
#Region "IAmReportButton Interface"
   ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
      Get
         Return _pdf
      End Get
   End Property
   ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
      Get
         Dim oReturn As New Dictionary(Of ReportDataNeeded, Boolean)
         For Each oValue In System.Enum.GetValues(GetType(ReportDataNeeded))
            oReturn(oValue) = False
         Next
         Return oReturn
      End Get
   End Property
   ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
      Get
         Return {}
      End Get
   End Property
   ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
      Get
         Return ToolTip1.GetToolTip(btPrint)
      End Get
   End Property
   ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
      Get
         ' The short name is the button caption.
         Return btPrint.Text
      End Get
   End Property
   ''' <summary>
   ''' Print(True) behaves like a user click and downloads; Print(False) leaves the bytes in PDF for
   ''' the caller to read after this returns.
   ''' </summary>
   Public Sub Print(send As Boolean) Implements IAmReportButton.Print
      _send = send
      btPrint.PerformClick()
      _send = True
   End Sub
#End Region

   ''' <summary>
   ''' Takes Reporting_DataTable_Mapa_QTU3 from the current session's Report object; the .xls file
   ''' name joins MAPAQTU3 with the current date from To_ddmmyyyy_ZeroPadded.
   ''' </summary>
   Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click

      Dim dt As DataTable = SessionHelper.GetFromSession.Report.Reporting_DataTable_Mapa_QTU3
      Using ms As New MemoryStream
         dt.ToExcelStream(ms)
         If _send Then SendFile(ms.ToByteArray, "MAPAQTU3(" & Now.To_ddmmyyyy_ZeroPadded & ").xls", DownloadContentType.Excel_xls) Else _pdf = ms.ToByteArray
      End Using
   End Sub
End Class
