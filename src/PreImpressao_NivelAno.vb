' Pre-print panel with a single checkbox whose state Print copies into the print options;
' BadDataOn never reports a problem and OpcionalMethod ignores its arguments.
Imports Gizmox.WebGUI.Forms

Public Class PreImpressao_NivelAno
    Implements ImPrePrintable

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)

    End Function
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ImprimirNivelAno = ckbImp.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
