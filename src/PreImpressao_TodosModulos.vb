Public Class PreImpressao_TodosModulos
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lstMessages As New List(Of String)

        ' rbtnNao starts checked in the designer, so this only fires if that default is removed.
        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then
            lstMessages.Add("Tem que selecionar se pretende todos os docentes ou não.")
            Return lstMessages
        End If

        Return lstMessages
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' False unless Sim is checked.
        opcoes.TodosModulos = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
