''' <summary>
''' Pre-print option that copies the Sim radio button into the continuous-printing flag; it reports
''' no validation errors and its optional method does nothing.
''' </summary>
Public Class PreImpressao_ImpressaoContinua
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' False whenever Sim is unchecked, including when no button is chosen.
        opcoes.ImpressaoContinua = rbtnSim.Checked

    End Sub

    Public Sub OpcionalMethod(ByVal param As Object()) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
