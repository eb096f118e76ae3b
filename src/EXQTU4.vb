' Exports a data table kept in the session report state as an Excel file for a report button. A
' click either downloads the file or, when Print is called with False, keeps the bytes in the PDF
' property. In that case the PDF property holds Excel content despite its name. The choice between
' the two outcomes rests only on the _send field at the moment of the click.
Imports i9.Services.Reports
Imports System.IO
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports System.Collections.Generic

Public Class EXQTU4
    Inherits InovarMais.Core.Web.UserControlBase
    Implements IAmReportButton




#Region "Fields"
    ''' <summary>
    ''' Decides whether the click handler downloads the file or stores its bytes. It starts as True,
    ''' so a direct user click downloads.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
#End Region


#Region "Ctor"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
#End Region

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Marks every ReportDataNeeded value as False, so this button asks for none of the
            ' optional report data.
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _enum In [Enum].GetValues(GetType(ReportDataNeeded))
                result(_enum) = False
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array means no teaching levels are attached to this report.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The long report name is the button's tooltip text, and the short name is its
            ' caption.
            Return Me.ToolTip1.GetToolTip(Me.btPrint)
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.btPrint.Text
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' _send is set back to True afterwards, so later clicks on the button download.
        Me._send = send
        ' PerformClick runs btPrint_Click at once with the _send value set just above.
        Me.btPrint.PerformClick()
        Me._send = True
    End Sub
    Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click

        Dim DT = SessionHelper.GetFromSession.Report.Reporting_DataTable_Mapa_QTU4

        Using memoryStream As New MemoryStream

            DT.ToExcelStream(memoryStream)

            If Me._send Then
                ' The file name is MAPAQTU4, then today's date in parentheses, then .xls.
                Me.SendFile(memoryStream.ToByteArray(8192), "MAPAQTU4" & "(" & Now.To_ddmmyyyy_ZeroPadded & ")" & ".xls", InovarMais.Core.Shared.DownloadContentType.Excel)
            Else
                ' The stored bytes are the Excel stream, not a PDF.
                Me._pdf = memoryStream.ToByteArray(8192)
            End If

        End Using
    End Sub
End Class
