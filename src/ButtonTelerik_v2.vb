' Holds a single already-rendered file and delivers it once. AddContent replaces whatever is held.
' The Publish overloads take the file name from IAmReportButton and hand over to
' PublishWithFileName. That method checks the name and the content, fixes the extension, sends or
' bus-publishes the bytes and then forgets them.
Imports InovarMais.Core.Shared

Public Class ButtonTelerik_v2
    Inherits ButtonReportGUI

    Private pContent As Byte()
    Private pShowWarning As Boolean = True

    Public Sub AddContent(content As Byte())
        pContent = content
    End Sub

    Public Function Publish(send As Boolean) As Byte()
        Return Publish(send, DownloadContentType.pdf)
    End Function

    Public Function Publish(send As Boolean, preConfigs As PrePrintDTO) As Byte()
        Return Publish(send, preConfigs.Formato)
    End Function

    Public Function Publish(send As Boolean, format As DownloadContentType, Optional extension As String = ".pdf") As Byte()
        Dim imprime = TryCast(Me, IAmReportButton)
        If imprime Is Nothing Then Return Nothing

        Return PublishWithFileName(send, imprime.NomeReduzidoRelatorio, format, extension)
    End Function

    ''' <summary>
    ''' A blank file name returns Nothing silently and keeps the content; only null or empty content
    ''' shows the warning, unless it is hidden.
    ''' </summary>
    Public Function PublishWithFileName(send As Boolean, fileName As String, format As DownloadContentType, Optional extension As String = ".pdf") As Byte()
        If String.IsNullOrWhiteSpace(fileName) Then
            Return Nothing
        ElseIf pContent Is Nothing OrElse pContent.Length = 0 Then
            If pShowWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            End If

            Return Nothing
        End If

        ' Only the default .pdf extension, matched ignoring case and surrounding spaces, is
        ' replaced. Publish(send, xls) gets .xls and doc gets .docx; any other extension is kept
        ' as given.
        If extension.ToLower.Trim = ".pdf" Then
            Select Case format
                Case DownloadContentType.xls
                    extension = ".xls"
                Case DownloadContentType.doc
                    extension = ".docx"
            End Select
        End If

        If send Then
            SendFile(pContent, fileName & extension, format)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, pContent, fileName, extension, format))
        End If

        ' The content is dropped after delivery, so pContent is Nothing here and the function
        ' returns Nothing on this path as well.
        pContent = Nothing

        Return pContent
    End Function

    Public Sub HideWarningMessage()
        pShowWarning = False
    End Sub
    Public Sub ShowWarningMessage()
        pShowWarning = True
    End Sub
    Private Sub ButtonTelerik_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        pContent = Nothing
    End Sub

End Class
