' Shows an attached file in a window and lets the user download it. Populate checks the name
' against the accepted extensions and keeps the bytes and name for the download link. It then
' writes the bytes, content type and name into the session and points an embedded page box at
' ShowPDF.aspx. Closing the form clears those session entries.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Forms.Hosts
Imports Gizmox.WebGUI.Common
Imports imgs = InovarMais.Core.Web.imgs
Imports cores = InovarMais.Core.Web.cores
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.JavaScript
Imports InovarMais.Core.Web.Classes

Public Class JShowFile
    Inherits FormBase

    ''' <summary>
    ''' Extensions accepted by Populate. Each one is matched as a substring of the lowercased name,
    ''' so "Scan.PDF" passes.
    ''' </summary>
    Public Shared KnownFileExtensions As List(Of String) = {".pdf",
                                                            ".png",
                                                            ".jpg", ".jpeg", ".jfif", ".pjpeg", ".pjp",
                                                            ".svg"}.ToList

    Dim _id As Integer
    Dim _name As String
    Public myAspx As AspPageBox

    ''' <summary>
    ''' Bytes and name from the last accepted Populate call, sent when the download link is clicked.
    ''' </summary>
    Dim myFile As Byte()
    Dim myFileName As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sets the title even when the name is rejected. When the name contains no known extension, it
    ''' returns False before touching the fields or the session.
    ''' </summary>
    Public Function Populate(titulo As String, name As String, fileArray As Byte()) As Boolean
        Me.Text = If(String.IsNullOrEmpty(titulo), "Anexo", titulo)

        If Not KnownFileExtensions.Any(Function(x) name.ToLower.Contains(x)) Then
            Return False
        End If

        myFile = fileArray
        myFileName = name

        ''stack overflow when passing the bytes via query parameter
        SessionHelper.GetFromSession().FilePreview = fileArray
        SessionHelper.GetFromSession().FilePreviewContentType = GetContentType(name)
        SessionHelper.GetFromSession().FileNamePreview = name

        ' The page box is built only once. Later calls just replace the session values and reuse
        ' the existing viewer.
        If myAspx Is Nothing Then
            myAspx = New AspPageBox With {
                .Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
            }
            Panel2.Controls.Add(myAspx)
            myAspx.Path = "WebComponent/PdfViewer/ShowPDF.aspx"
            myAspx.Update()
        End If

        Return True
    End Function

    Public Function GetContentType(fileName As String) As String
        ' Order matters: ".docx" is tested before ".doc" because "report.docx" also contains
        ' ".doc". Names such as "photo.jfif" or "icon.svg" pass Populate but fall through to
        ' application/octet-stream here.
        If fileName.ToLower.Contains(".pdf") Then
            Return "application/pdf"
        ElseIf fileName.ToLower.Contains(".xlsx") Then
            Return "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
        ElseIf fileName.ToLower.Contains(".docx") Then
            Return "application/vnd.openxmlformats-officedocument.wordprocessingml.document"
        ElseIf fileName.ToLower.Contains(".doc") Then
            Return "application/msword"
        ElseIf fileName.ToLower.Contains(".png") Then
            Return "image/png"
        ElseIf fileName.ToLower.Contains(".jpeg") Then
            Return "image/jpeg"
        ElseIf fileName.ToLower.Contains(".jpg") Then
            Return "image/jpg"
        Else
            Return "application/octet-stream"
        End If
    End Function

    Private Sub lblDescarregar_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblDescarregar.LinkClicked
        Me.SendFile(myFile, myFileName, InovarMais.Core.Shared.DownloadContentType.Attachment)
    End Sub

    ''' <summary>
    ''' Resets the three session entries written by Populate.
    ''' </summary>
    Private Sub JShowFile_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SessionHelper.GetFromSession().FilePreview = Nothing
        SessionHelper.GetFromSession().FilePreviewContentType = ""
        SessionHelper.GetFromSession().FileNamePreview = ""
    End Sub

End Class
