''' <summary>
''' Implements ImPrePrintable without validation, as BadDataOn always returns an empty list. Print
''' sets the PrePrintDTO's ApenasModulosComNotas to rbtnSim's checked state, writing False when it
''' is unchecked.
''' </summary>
Public Class PreImpressao_ApenasModulosComNotas
    Implements ImPrePrintable


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ApenasModulosComNotas = Me.rbtnSim.Checked
    End Sub


    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
