' Shows a titled message with two clickable option labels and reports the choice. Clicking a label
' closes and disposes the form, raises that option's event, drops all subscribers of both events,
' then runs the matching Action field; any other close disposes and drops subscribers with no
' event or action.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Interfaces
Imports InovarMais.Core.Extensions
Public Class JEscolheUmaDeDuasOpcoesExtended
    Inherits InovarMais.Core.Web.FormBase

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Event OpcaoUm()
    Public Event OpcaoDois()

    Public Sub PopulateForm(titulo As String, mensagem As String, opcaoum As String, opcaodois As String)
        Me.Text = titulo.ToUpper()
        lblmsg.Text = mensagem
        lblopcaoum.Text = opcaoum
        lblopcaodois.Text = opcaodois
    End Sub

    Public OpcaoUmAction As Action
    Public OpcaoDoisAction As Action

    Private Sub lblopcaoum_Click(sender As Object, e As EventArgs) Handles lblopcaoum.Click
        ' Detached before Close so the closing handler does not dispose the form and clear
        ' subscribers before the event below is raised.
        RemoveHandler FormClosing, AddressOf JEscolheUmaDeDuasOpcoes_FormClosing
        Me.Close()

        RaiseEvent OpcaoUm()
        Me.Dispose()
        DisposeHandlers()
        ' DisposeHandlers does not clear the Action field, so it still runs after disposal.
        If OpcaoUmAction IsNot Nothing Then OpcaoUmAction.Invoke()

    End Sub
    Private Sub lblopcaodois_Click(sender As Object, e As EventArgs) Handles lblopcaodois.Click
        RemoveHandler FormClosing, AddressOf JEscolheUmaDeDuasOpcoes_FormClosing
        Me.Close()

        RaiseEvent OpcaoDois()
        Me.Dispose()
        DisposeHandlers()

        If OpcaoDoisAction IsNot Nothing Then OpcaoDoisAction.Invoke()
    End Sub

    Private Sub JEscolheUmaDeDuasOpcoes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
        DisposeHandlers()
    End Sub

    Private Sub DisposeHandlers()
        ' With no subscribers the event field is Nothing, so its list is read only when set.
        If OpcaoUmEvent IsNot Nothing Then
            For Each d As [Delegate] In OpcaoUmEvent.GetInvocationList()
                RemoveHandler OpcaoUm, DirectCast(d, OpcaoUmEventHandler)
            Next
        End If
        If OpcaoDoisEvent IsNot Nothing Then
            For Each d As [Delegate] In OpcaoDoisEvent.GetInvocationList()
                RemoveHandler OpcaoDois, DirectCast(d, OpcaoDoisEventHandler)
            Next
        End If
    End Sub
End Class
