' Report button that hands out a fixed PDF read from the web application's physical folder instead
' of building a report. The public Print(send) sets the _send flag and then runs the private
' Print. The private Print loads the file into _pdf and either sends it to the browser as a
' download or publishes it on Bus for the current session. NeededData and NiveisEnsino report that
' no report data and no teaching levels are needed.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared

Public Class CAF_M
	Inherits ButtonTelerik
	Implements IAmReportButton

    ''' <summary>
    ''' Chooses download (True) or bus message (False) in the private Print; starts True, so the
    ''' click action downloads.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until Print has run, so PDF returns Nothing before the first print.
    ''' </summary>
    Dim _pdf As Byte()
    Public Extensao As String
    Public tipoFicheiro As DownloadContentType

    Public Sub New()
        ButtonText = "CAF-M"
        ButtonToolTip = "Componente de apoio familiar - Município"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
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
        ' Restores the default so a later button click downloads again, whatever this call chose.
        _send = True
    End Sub

    Public Shadows ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public Shadows ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A new dictionary on each read, with every ReportDataNeeded value set to False.
            Dim needed = New Dictionary(Of ReportDataNeeded, Boolean)()
            Dim item As Object
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(item) = False
            Next
            Return needed
        End Get
    End Property

    Private Sub Print()
        Me.Cursor = Cursors.WaitCursor
        ' The file is read again on every print, so changes on disk are picked up.
        _pdf = IO.File.ReadAllBytes(Utils.GetPhysicalWebPath(Me) & "MUNICIPIOS_UTIL/COMPONENTE_APOIO_FAMILIAR_21_22.pdf")
        ' With _send False, the bytes go out with name, extension and content type under this
        ' SessionId.
        If _send Then Me.SendFile(_pdf, "Componente Apoio Familiar.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Componente Apoio Familiar", ".pdf", DownloadContentType.PDF))

        Me.Cursor = Cursors.Default
    End Sub
End Class
