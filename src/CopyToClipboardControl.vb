' Wires a button to a registered client-side copy action and turns the browser's result event back
' into a server-side outcome. SetButtonClientAction must run before a failure event arrives,
' because the fallback dialog reads the text it stored. On failure, either a manual-copy dialog
' opens or OnCopyEnded receives False, depending on ShowManualCopyOnFail.
Imports InovarMais.Core.Web

''' <summary>
'''copia para o clipboard
''' </summary>
''' <remarks></remarks>
Public Class CopyToClipboardControl
    Inherits UserControlBase

    Public Property ShowManualCopyOnFail As Boolean = True
    Public Property OnCopyEnded As Action(Of Boolean)

    ''' <summary>
    ''' Kept so the manual-copy dialog can show the same text the client tried to copy; it stays
    ''' empty until SetButtonClientAction runs.
    ''' </summary>
    Private _textToCopy As String = ""

    Public Sub SetButtonClientAction(btn As Gizmox.WebGUI.Forms.Button, textToCopy As String)
        _textToCopy = textToCopy
        btn.ClientAction = GetClientAction(textToCopy)
    End Sub


    Private Function GetClientAction(textToCopy As String) As Gizmox.WebGUI.Forms.RegisteredClientAction
        Dim clientAction As Gizmox.WebGUI.Forms.RegisteredClientAction = Gizmox.WebGUI.Forms.RegisteredClientAction.CreateWithId(Me, "copyToClipboard", {textToCopy})
        Return clientAction
    End Function


    ''' <summary>
    ''' The two result type strings must match the events raised by the client action; any other
    ''' event type goes to the base class unchanged.
    ''' </summary>
    Protected Overrides Sub FireEvent(objEvent As Gizmox.WebGUI.Common.Interfaces.IEvent)
        If objEvent.Type = "copyToClipboardResultSucess" Then
            If OnCopyEnded IsNot Nothing Then
                OnCopyEnded.Invoke(True)
            End If
        ElseIf objEvent.Type = "copyToClipboardResultFailed" Then
            ' When the dialog is shown, OnCopyEnded is not invoked at all.
            If ShowManualCopyOnFail Then
                Dim jCopiarManual As New JCopiarTextoManual()
                jCopiarManual.Populate(_textToCopy)
                jCopiarManual.ShowDialog()
            Else
                If OnCopyEnded IsNot Nothing Then
                    OnCopyEnded.Invoke(False)
                End If
            End If
        Else
            MyBase.FireEvent(objEvent)
        End If
    End Sub
End Class
