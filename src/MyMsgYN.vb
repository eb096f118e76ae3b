Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions


''' <summary>
''' Each dialog runs the yes/no actions and parameters it was opened with, so a second dialog
''' opened before the first is answered does not replace the actions the first would run.
''' </summary>
Public Class MyMsg(Of Ty, Tn)

    Public Shared Sub PrintYN(body As String, yes As Action(Of Ty), yes_param As Ty, no As Action(Of Tn), no_param As Tn)
        PrintYN(body, "AVISO", yes, yes_param, no, no_param)
    End Sub

    Public Shared Sub PrintYN(body As String, subject As String, yes As Action(Of Ty), yes_param As Ty, no As Action(Of Tn), no_param As Tn)
        ' A body that NullOrEmpty matches shows no dialog.
        If body.NullOrEmpty Then Exit Sub

        Dim y As New MyPrintYN.UI(subject)
        y.PopulateForm(body)
        y.AddHandlerTo(Sub() yes.Invoke(yes_param), Sub() no.Invoke(no_param))
        y.ShowDialog()
    End Sub

    Public Shared Sub YN(body As String, yes As Action(Of Ty), yes_param As Ty, objForm As Form)
        YN(body, "AVISO", False, yes, yes_param, Nothing, Nothing, 320, 205, objForm)
    End Sub
    Public Shared Sub YN(body As String, yes As Action(Of Ty), yes_param As Ty)
        YN(body, "AVISO", False, yes, yes_param, Nothing, Nothing, 320, 205, Nothing)
    End Sub
    Public Shared Sub YN(body As String, subject As String, yes As Action(Of Ty), yes_param As Ty)
        YN(body, subject, False, yes, yes_param, Nothing, Nothing, 320, 205, Nothing)
    End Sub

    Public Shared Sub YN(body As String, yes As Action(Of Ty), yes_param As Ty, no As Action(Of Tn), no_param As Tn)
        YN(body, "AVISO", False, yes, yes_param, no, no_param, 320, 205, Nothing)
    End Sub

    ''' <summary>
    ''' The shorter overloads default to no close button, a 320 x 205 size and no owner form.
    ''' </summary>
    Public Shared Sub YN(body As String, subject As String, showCloseButton As Boolean, yes As Action(Of Ty), yes_param As Ty, no As Action(Of Tn), no_param As Tn, width As Integer, height As Integer, objForm As Form)

        Dim msg As MyYesOrNoMessageBox = New MyYesOrNoMessageBox()
        msg._ConteudoMensagem = body
        msg._TituloMensagem = subject
        msg._MostraBotaoFechar = showCloseButton

        msg.Width = width
        msg.Height = height

        ' Handlers are attached only for actions that were supplied, and each one runs the
        ' action and parameter given for this dialog.
        If Not yes Is Nothing Then
            AddHandler msg.BotaoSimClicked, Sub() yes.Invoke(yes_param)
        End If

        If Not no Is Nothing Then
            AddHandler msg.BotaoNaoClicked, Sub() no.Invoke(no_param)
        End If

        ' With no owner form, the dialog is shown without an owner.
        If objForm Is Nothing Then
            msg.ShowDialog()
        Else
            msg.ShowDialog(objForm)
        End If

    End Sub

End Class
