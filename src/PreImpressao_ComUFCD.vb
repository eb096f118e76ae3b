' Offers a yes/no choice for the ComUFCD print option through two radio buttons. Load selects yes,
' and BadDataOn never reports errors but re-selects yes if neither button is checked. Print then
' copies the choice into the shared options object.
Imports Gizmox

Public Class PreImpressao_ComUFCD
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable


    Public Sub New()

        ' This call is required by the WebGUI Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lstErros As New List(Of String)

        If rbtNao.Checked = False AndAlso rbtSim.Checked = False Then
            rbtSim.Checked = True
        End If

        Return lstErros
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Any state other than rbtNao checked gives True, including when neither button is
        ' checked.
        opcoes.ComUFCD = If(rbtNao.Checked, False, True)
    End Sub


    Private Sub PreImpressao_PDF_DOC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        rbtSim.Checked = True
        rbtNao.Checked = False
    End Sub

    Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
