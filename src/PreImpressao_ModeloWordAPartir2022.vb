''' <summary>
''' Option panel with nothing to validate: BadDataOn always returns an empty list, and Print copies
''' the ckbModeloAPartir2022 checkbox state into ModeloWordAPartir2022 on the options.
''' </summary>
Public Class PreImpressao_ModeloWordAPartir2022
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ModeloWordAPartir2022 = ckbModeloAPartir2022.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
