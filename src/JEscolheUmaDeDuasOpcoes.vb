' A prompt form offering two choices as clickable labels, each backed by an event and an Action
' field. Picking a label bypasses the closing handler, closes the form, raises that option's
' event, and disposes the form. It then clears every event subscriber and finally runs that
' option's Action. Closing any other way, such as with the close box, only disposes the form and
' clears subscribers, so neither option's event nor its Action runs. HideOpcaoDois and HideClose
' adapt the form to a single choice or to a choice the user cannot dismiss.
#Region " Imports "

Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web

#End Region

Public Class JEscolheUmaDeDuasOpcoes
    Inherits FormBase

#Region " Properties "

    Delegate Sub OpcaoUmEventHandler()
    Delegate Sub OpcaoDoisEventHandler()

    Public Event OpcaoUm As OpcaoUmEventHandler
    Public Event OpcaoDois As OpcaoDoisEventHandler
    ''' <summary>
    ''' Plain fields, not events, so DisposeHandlers leaves them set and they still run after
    ''' subscribers are cleared.
    ''' </summary>
    Public OpcaoUmAction As Action
    Public OpcaoDoisAction As Action

#End Region

#Region " Général "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub PopulateForm(titulo As String, mensagem As String, opcaoum As String, opcaodois As String)
        Me.Text = titulo.ToUpper
        Me.lblmsg.Text = mensagem
        Me.lblopcaoum.Text = opcaoum
        Me.lblopcaodois.Text = opcaodois
    End Sub

    Public Sub SetMessageLineHeight()

    End Sub

    Public Sub HideOpcaoDois()

        Me.lblopcaodois.Visible = False
        ' Anchoring left and right lets the remaining option stretch across the form's width.
        Me.lblopcaoum.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        ' Shrinks the form by exactly the hidden label's height so no empty gap is left.
        Me.Height -= Me.lblopcaodois.Height

    End Sub

    Public Sub HideClose()

        ' Without the close box, picking one of the options is the only way to leave.
        Me.CloseBox = False

    End Sub

#End Region

#Region " Controles "

    Private Sub lblopcaoum_Click(sender As Object, e As EventArgs) Handles lblopcaoum.Click

        ' Close would otherwise trigger the FormClosing handler, which clears all subscribers
        ' before RaiseEvent below could reach them.
        RemoveHandler Me.FormClosing, AddressOf JEscolheUmaDeDuasOpcoes_FormClosing

        Me.Close()

        RaiseEvent OpcaoUm()

        Me.Dispose()

        ' The Action is invoked after this, so it fires even though every event handler has been
        ' removed.
        DisposeHandlers()

        If OpcaoUmAction IsNot Nothing Then
            OpcaoUmAction.Invoke()
        End If

    End Sub

    Private Sub lblopcaodois_Click(sender As Object, e As EventArgs) Handles lblopcaodois.Click

        RemoveHandler Me.FormClosing, AddressOf JEscolheUmaDeDuasOpcoes_FormClosing

        Me.Close()

        RaiseEvent OpcaoDois()

        Me.Dispose()

        DisposeHandlers()

        If OpcaoDoisAction IsNot Nothing Then
            OpcaoDoisAction.Invoke()
        End If

    End Sub

    Private Sub JEscolheUmaDeDuasOpcoes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Me.Dispose()
        DisposeHandlers()

    End Sub

    Private Sub DisposeHandlers()

        ' OpcaoUmEvent is the backing delegate VB keeps for event OpcaoUm, and it is Nothing when
        ' no one subscribed.
        If OpcaoUmEvent IsNot Nothing Then
            For Each handler As [Delegate] In OpcaoUmEvent.GetInvocationList()
                RemoveHandler OpcaoUm, CType(handler, OpcaoUmEventHandler)
            Next
        End If

        If OpcaoDoisEvent IsNot Nothing Then
            For Each handler As [Delegate] In OpcaoDoisEvent.GetInvocationList()
                RemoveHandler OpcaoDois, CType(handler, OpcaoDoisEventHandler)
            Next
        End If

    End Sub

#End Region

End Class
