' Builds an Excel .xls file from the session's QTU2 map DataTable and either downloads it or keeps
' the bytes for the PDF property. User clicks and Print share one handler. Print only switches
' _send around a synchronous PerformClick, so its choice holds for that single run.
Imports System.IO
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports System.Windows.Forms
Imports i9.Services
Public Class EXQTU2
   Inherits UserControlBase
   Implements IAmReportButton
#Region "Globals"
   ''' <summary>
   ''' Print sets it for its own click and then restores it, so a user click downloads.
   ''' </summary>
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
   ''' <summary>
   ''' Returns an empty array, so no NivelEnsino value is listed for this report.
   ''' </summary>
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
         Return btPrint.Text
      End Get
   End Property
   ''' <summary>
   ''' PerformClick runs btPrint_Click before returning, which is why _send can be reset right
   ''' after; the handler never sees the caller's value once Print ends.
   ''' </summary>
   Public Sub Print(send As Boolean) Implements IAmReportButton.Print
      _send = send
      btPrint.PerformClick()
      _send = True
   End Sub
#End Region

   Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click

      Dim dt As DataTable = SessionHelper.GetFromSession.Report.Reporting_DataTable_Mapa_QTU2

      ' The DataTable is written into memory, and the bytes are taken out before the Using block
      ' disposes the stream.
      Using ms As New MemoryStream
         dt.ToExcelStream(ms)
         If _send Then SendFile(ms.ToByteArray, "MAPAQTU2(" & Now.To_ddmmyyyy_ZeroPadded & ").xls", DownloadContentType.Excel_xls) Else _pdf = ms.ToByteArray
      End Using
   End Sub
End Class
