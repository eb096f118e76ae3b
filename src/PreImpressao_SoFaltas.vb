''' <summary>
''' Asks whether the printout should hold only summaries where the teacher was absent. Print copies
''' the "yes" state into ApenasSumariosComFaltaProfessor. BadDataOn complains when neither button is
''' checked, and OpcionalMethod ignores its parameters.
''' </summary>
Public Class PreImpressao_SoFaltas
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable



    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim list As New List(Of String)
        If (Not Me.rbtnNao.Checked AndAlso Not Me.rbtnSim.Checked) Then
            list.Add("Tem que selecionar se pretende que a impressão contenha, ou não, apenas os sumários com falta do(s) professore(s).")
        End If
        Return list
    End Function


    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ApenasSumariosComFaltaProfessor = Me.rbtnSim.Checked
    End Sub
End Class
