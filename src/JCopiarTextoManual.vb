' Dialog that shows the text preselected so the user can copy it by hand.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web

Public Class JCopiarTextoManual
    Inherits FormBase

    Public Sub Populate(text As String)
        txt.Text = text
        txt.SelectAll()
    End Sub
End Class
