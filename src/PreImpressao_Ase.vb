''' <summary>
''' Implements ImPrePrintable for the Ase flag, and BadDataOn always reports no errors. On load,
''' when the application config's PermiteImpressaoWord is False, the form checks rbtSim and clears
''' rbtNao. Print then writes False for rbtNao or True for rbtSim, and leaves opcoes.Ase unchanged
''' if neither is checked.
''' </summary>
Public Class PreImpressao_Ase
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        If Me.rbtNao.Checked = True Then
            opcoes.Ase = False
        ElseIf rbtSim.Checked = True Then

            opcoes.Ase = True
        End If

    End Sub

    Private Sub PreImpressao_PDF_DOC_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        If ApplicationHelper.GetFromApplication().Config.PermiteImpressaoWord = False Then
            Me.rbtSim.Checked = True
            Me.rbtNao.Checked = False
        End If
    End Sub


    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
