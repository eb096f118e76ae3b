' Report button that serves one fixed PDF about school social action, read from disk under the
' application's physical web path. A click or a call to Print(send) runs the private Print. That
' method loads the bytes into _pdf, then either sends them to the browser as a download or
' publishes an ImprimeRelatorio message on the bus. The _send field decides which of the two
' routes is taken.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared

Public Class ASE_M
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True, so a plain click downloads the file; only Print(send) changes it, and only
    ''' for the length of one call.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Shadows Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
        ' Restores the default so later clicks download again instead of publishing.
        Me._send = True
    End Sub

    Public Sub New()
        ButtonText = "ASE-M"
        ButtonToolTip = "Ação Social Escolar - Município"

        SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every member of the enum is mapped to False, so the report asks for no extra data,
            ' and new enum members are covered without changes here.
            For Each r As Object In System.Enum.GetValues(GetType(ReportDataNeeded))
                dict(CType(r, ReportDataNeeded)) = False
            Next

            Return dict
        End Get
    End Property
    Public tipoFicheiro As DownloadContentType, Extensao As String
    Private Shadows Sub Print()
        Me.Cursor = Cursors.WaitCursor

        ' The file is read again on every print, and the PDF property returns whatever was read
        ' last.
        _pdf = IO.File.ReadAllBytes(Utils.GetPhysicalWebPath(Me) + "MUNICIPIOS_UTIL/ACAO_SOCIAL_ESCOLAR_21_22.pdf")
        If _send Then SendFile(_pdf, "Ação Social Escolar.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ação Social Escolar", ".pdf", DownloadContentType.Pdf))
        Me.Cursor = Cursors.Default
    End Sub

End Class
