' Dialog where the user picks Word or PDF output and sets rbtnSobreFotografia, then hands both to
' the caller through the Opcoes callback on save.
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms

Public Class JOpcoesEB019
  Inherits FormBase

  ''' <summary>
  ''' Set by the caller; if left unset, saving just closes the form.
  ''' </summary>
  Public Opcoes As Action(Of PrePrintDTO, Boolean)

#Region "Eventos"

  Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
    Dim prePrint As New PrePrintDTO()
    ' With neither button checked, the DTO is passed on with Extensao and Formato unset.
    If (rbtDoc.Checked) Then
      prePrint.Extensao = ".doc"
      prePrint.Formato = DownloadContentType.Doc
    ElseIf rbtPDF.Checked Then
      prePrint.Extensao = ".pdf"
      prePrint.Formato = DownloadContentType.Pdf
    End If

    Me.Close()
    Me.Dispose()

    If Opcoes IsNot Nothing Then Opcoes.Invoke(prePrint, rbtnSobreFotografia.Checked)
  End Sub

  Private Sub JOpcoesEB019_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()

    rbtPDF.Checked = True
    rbtDoc.Checked = False

    ' PDF is preselected, and Word is enabled only when the application config allows it.
    rbtDoc.Enabled = app.Config.PermiteImpressaoWord
  End Sub

#End Region

End Class
