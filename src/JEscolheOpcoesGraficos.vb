' Closes and disposes the form on save, then passes the PDF, Word and Excel radio states, in that
' order, to Imprime if set.
Imports Gizmox.WebGUI.Forms

Public Class JEscolheOpcoesGraficos

    Public Imprime As Action(Of Boolean, Boolean, Boolean)

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.Close()
        Me.Dispose()
        If (Imprime IsNot Nothing) Then
            Imprime(rbtPDF.Checked, rbtWord.Checked, rbtExcel.Checked)
        End If
    End Sub
 
End Class
