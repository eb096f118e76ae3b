' A yes/no dialog form that raises one of two events when the user answers and blocks other ways
' of closing unless allowed. Callers set the title, message and close permission through
' write-only properties, then subscribe. Each button closes and disposes the form, raises its
' event, then detaches every subscriber. A print button appears when the shown message was
' shortened.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms

Public Class MyYesOrNoMessageBox
    Inherits InovarMais.Core.Web.FormBase

    Public Delegate Sub BotaoNaoClickedEventHandler()
    Public Event BotaoNaoClicked As BotaoNaoClickedEventHandler
    Public Delegate Sub BotaoSimClickedEventHandler()
    Public Event BotaoSimClicked As BotaoSimClickedEventHandler

    ''' <summary>
    ''' Starts False, so FormClosing cancels every close until a button sets it or
    ''' _MostraBotaoFechar passes True.
    ''' </summary>
    Dim canClose As Boolean

    <System.ComponentModel.Browsable(False)> _
    Public WriteOnly Property _TituloMensagem() As String
        Set(value As String)
            Me.Text = value.ToUpper

        End Set
    End Property

    Dim _mensagemCompleta As String
    <System.ComponentModel.Browsable(False)> _
    Public WriteOnly Property _ConteudoMensagem() As String
        Set(value As String)
            _mensagemCompleta = value
            Me.txtMsg.Text = Utils.TruncaTextoParaChrome(value, 2000)
            ' Visible only when the shown text's length differs from the full message's.
            Me.BtPrint.Visible = _mensagemCompleta.Length <> txtMsg.Text.Length

        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public WriteOnly Property _MostraBotaoFechar() As Boolean
        Set(value As Boolean)
            canClose = value

        End Set
    End Property

    Private Sub BtNao_Click(sender As Object, e As EventArgs) Handles BtNao.Click
        ' Must precede Close, or FormClosing would cancel it.
        canClose = True
        Me.Close()
        Me.Dispose()
        ' Raised after Close and Dispose, so handlers run once the dialog is gone.
        RaiseEvent BotaoNaoClicked()
        ' Runs after raising, so current subscribers still get this one call.
        DisposeHandlers()
    End Sub

    Private Sub BtSim_Click(sender As Object, e As EventArgs) Handles BtSim.Click
        canClose = True
        Me.Close()
        Me.Dispose()
        RaiseEvent BotaoSimClicked()
        DisposeHandlers()
    End Sub

    Private Sub MyYesOrNoMessageBox_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.canClose = False Then
            e.Cancel = True
        End If
    End Sub

    Private Sub DisposeHandlers()
        ' BotaoNaoClickedEvent is the delegate VB declares behind the event; Nothing means no
        ' subscribers.
        If Not BotaoNaoClickedEvent Is Nothing Then
            For Each item As [Delegate] In BotaoNaoClickedEvent.GetInvocationList
                RemoveHandler Me.BotaoNaoClicked, CType(item, BotaoNaoClickedEventHandler)
            Next
        End If
        If Not BotaoSimClickedEvent Is Nothing Then
            For Each item As [Delegate] In BotaoSimClickedEvent.GetInvocationList
                RemoveHandler Me.BotaoSimClicked, CType(item, BotaoSimClickedEventHandler)
            Next
        End If
    End Sub

    Private Sub BtPrint_Click(sender As Object, e As EventArgs) Handles BtPrint.Click
        ' Uses the full stored message, not the possibly shortened display text.
        Using pdfStream As IO.Stream = Utils.GeraRelatorioErros(Me.Text, _mensagemCompleta)
            SendFile(pdfStream, Guid.NewGuid.ToString + ".pdf", InovarMais.Core.Shared.DownloadContentType.Pdf)
        End Using
    End Sub

End Class
