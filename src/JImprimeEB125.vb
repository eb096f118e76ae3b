' Shows print choices (Word or PDF format, one of five options, and free text used only with the
' fifth) and passes them to a callback supplied by the caller once the print button closes the
' form.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared

Public Class JImprimeEB125
    Inherits FormBase

    ''' <summary>
    ''' The caller sets this; it receives the extension, the content type, the five option flags in
    ''' order, and the free text.
    ''' </summary>
    Public OpccoesEscolhidas As Action(Of String, DownloadContentType, Boolean, Boolean, Boolean, Boolean, Boolean, String)


    Private Sub btImprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btImprimir.Click
        If Not rbtDoc.Checked AndAlso Not rbtPDF.Checked Then
            MyMsg.W("Tem que selecionar um formato.")
            Exit Sub
        End If

        ' The closing handler is detached first so this close does not also dispose through it.
        RemoveHandler Me.FormClosing, AddressOf JImprimeEB121_FormClosing
        Me.Close()
        Me.Dispose()
        If OpccoesEscolhidas IsNot Nothing Then
            ' Word output maps to ".zip" with the Office content type; otherwise ".pdf" with the
            ' PDF type.
            OpccoesEscolhidas(If(rbtDoc.Checked, ".zip", ".pdf"),
                              If(rbtDoc.Checked, DownloadContentType.ContentTypeOfficeDocument, DownloadContentType.ContentTypePdf),
                              rbOP1.Checked, rbOP2.Checked, rbOP3.Checked, rbOP4.Checked, rbOP5.Checked, txtOutro.Text)
        End If
    End Sub

    Private Sub JImprimeEB121_FormClosing(ByVal sender As System.Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub



    ''' <summary>
    ''' The text box is editable only while the fifth option is checked; unchecking it clears the
    ''' text, so the callback then gets an empty string.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbOP5.CheckedChanged
        txtOutro.ReadOnly = Not rbOP5.Checked
        If Not rbOP5.Checked Then txtOutro.Text = ""
    End Sub
End Class
