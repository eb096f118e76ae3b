' Exports the PropostasToExcel data in the session report to an .xlsx workbook. The same button
' can also hand that workbook to the message bus instead of the browser. The constructor styles
' the button and wires the click action to Print. Print(send) toggles _send around the private
' Print, which reads the session data and exports it. The bytes from the latest export remain
' available through PDF.
Imports Gizmox.WebGUI
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Resources
Imports InovarMais.Core.ObjectModel.Patterns
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions.Files
Imports System.Data.OleDb
Imports InovarMais.Core.Extensions
Imports System.Web.HttpUtility
Imports EnsinoBasico.ReportFilter
Imports Gizmox.WebGUI.Common.Interfaces
Imports EnsinoBasico.Extensions
Imports EnsinoBasico.com.gizmox.webgui.forms.office

Public Class EXPropostas
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Stays True except during a Print(False) call. Restoring it afterwards makes ordinary clicks
    ''' download the file.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Workbook bytes from the last export. They remain Nothing until data is found and exported.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public Sub New()
        ' The caption is derived by PrintHelper from this type's name and "EX".
        ' NomeReduzidoRelatorio passes that caption back through the helper.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EX")
        ButtonToolTip = "Exportar para Excel"
        Me.SetCustomTemplate("BtReportExcel_Style")
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty dictionary built anew on every read, with no ReportDataNeeded keys set.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toret = New Dictionary(Of ReportDataNeeded, Boolean)()
            Return toret
        End Get
    End Property

#Region "Methods"

#Region "Private"

    Private Sub Print()
        Dim results = SessionHelper.GetFromSession.Report.PropostasToExcel

        ' No session data means a warning only. _pdf keeps any bytes from an earlier export.
        If results Is Nothing Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
        Else
            _pdf = results.ExportToNewXLSXByteArrayExcel(False, "")
            ' The download is named Propostas.xlsx. In publish mode the message gets "Propostas"
            ' and ".xlsx" as separate arguments.
            If _send Then SendFile(_pdf, "Propostas.xlsx", InovarMais.Core.Shared.DownloadContentType.EXCEL) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Propostas", ".xlsx", InovarMais.Core.Shared.DownloadContentType.EXCEL))
        End If
    End Sub

#End Region

#End Region
End Class
