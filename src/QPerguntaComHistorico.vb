' Hosts a supplied control in a panel beside a history button, and clicking the button passes the
' stored question id to the callback.
Imports Gizmox.WebGUI.Forms
Public Class QPerguntaComHistorico
    Inherits InovarMais.Core.Web.UserControlBase

    Private _idPergunta As String

    Private _onShowHistorico As Action(Of String)

    Public Overloads Sub PopulateForm(control As Control, idPergunta As String, onShowHistorico As Action(Of String))
        _idPergunta = idPergunta
        _onShowHistorico = onShowHistorico

        pnlMain.Controls.Add(control)

        ' Height is copied once here, so later size changes of the hosted control are not
        ' followed.
        Me.Height = control.Height
    End Sub

    Private Sub btnHistorico_Click(sender As Object, e As EventArgs) Handles btnHistorico.Click
        ' With no callback, the click is ignored.
        If _onShowHistorico IsNot Nothing Then
            _onShowHistorico.Invoke(_idPergunta)
        End If
    End Sub
End Class
