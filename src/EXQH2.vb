Imports System.IO
Imports Gizmox.WebGUI.Common.Resources
Imports InovarMais.Core.ObjectModel.Patterns
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Files
Imports System.Web.HttpUtility
Imports EnsinoBasico.ReportFilter
Imports Gizmox.WebGUI
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms

Public Class EXQH2
    Inherits InovarMais.Core.Web.UserControlBase
    Implements IAmReportButton

    Private _send As Boolean = True

    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' Both report names are read from the control: the tooltip ToolTip1 assigns to
            ' btPrint, and btPrint's caption.
            Return Me.ToolTip1.GetToolTip(Me.btPrint)
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.btPrint.Text
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        ' PerformClick runs btPrint_Click, which reads _send. The flag must therefore be set on
        ' the previous line, before this call.
        btPrint.PerformClick()
        _send = True
    End Sub

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toret = New Dictionary(Of ReportDataNeeded, Boolean)()
            ' Each ReportDataNeeded value is added with False, so the dictionary has a key for
            ' every member of the enum.
            For Each i In [Enum].GetValues(GetType(ReportDataNeeded))
                toret(CType(i, ReportDataNeeded)) = False
            Next
            Return toret
        End Get
    End Property


#Region "Eventhandlers"

    Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click
        Dim results = SessionHelper.GetFromSession.Report.Reporting_DataTable_Mapa_QH2
        ' The stream lives only for this handler. Its bytes are copied out before Using disposes
        ' it.
        Using fs = New MemoryStream
            results.ToExcelStream(fs)
            ' _send is False only while Print(False) runs, so a user click downloads the bytes
            ' instead of storing them.
            If _send Then
                ' The download name carries the current date from To_ddmmyyyy_ZeroPadded, inside
                ' MAPAQH2(...).xls.
                SendFile(fs.ToByteArray(8192), "MAPAQH2(" + Now.To_ddmmyyyy_ZeroPadded() + ").xls", InovarMais.Core.Shared.DownloadContentType.EXCEL)
            Else
                _pdf = fs.ToByteArray(8192)
            End If
        End Using
    End Sub

#End Region

End Class
