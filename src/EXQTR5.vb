' Turns the session's QTR5 map DataTable into an Excel .xls file and either sends it as a download
' or keeps its bytes for the PDF property. A user click downloads directly. Print sets _send,
' raises the button's Click synchronously through PerformClick, then sets _send back to True, so
' the handler sees the caller's choice only for that run.
Imports System.IO
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports System.Windows.Forms
Imports i9.Services
Public Class EXQTR5
   Inherits UserControlBase
   Implements IAmReportButton
#Region "Globals"
   ''' <summary>
   ''' True makes a direct click download the file; Print sets it for its own run and restores it
   ''' afterwards.
   ''' </summary>
   Dim _send As Boolean = True
   Dim _pdf As Byte()
#End Region
#Region "IAmReportButton Interface"
   ''' <summary>
   ''' Nothing until a Print(False) run has stored bytes; after that it holds the .xls output of the
   ''' most recent such run.
   ''' </summary>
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
         Return btPrint.Text
      End Get
   End Property
   Public Sub Print(send As Boolean) Implements IAmReportButton.Print
      _send = send
      btPrint.PerformClick()
      _send = True
   End Sub
#End Region

   Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click

      Dim dt As DataTable = SessionHelper.GetFromSession.Report.Reporting_DataTable_Mapa_QTR5

      Using ms As New MemoryStream
         dt.ToExcelStream(ms)
         ' With _send True the bytes go out as MAPAQTR5(<date>).xls typed as Excel; otherwise they
         ' replace _pdf and nothing is sent.
         If _send Then SendFile(ms.ToByteArray, "MAPAQTR5(" & Now.To_ddmmyyyy_ZeroPadded & ").xls", DownloadContentType.Excel_xls) Else _pdf = ms.ToByteArray
      End Using
   End Sub
End Class
