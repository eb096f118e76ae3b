' A pre-print option panel that never reports invalid input: BadDataOn returns an empty list,
' Print copies the checked state of rbtnSim and rbtnApenas into the DTO's two ECT attendance
' flags, and OpcionalMethod does nothing.
Partial Public Class PreImpressao_ComAssiduidadeECTExclusivo
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badData As New List(Of String)
        Return badData
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.IncluirAssiduidadeECT = Me.rbtnSim.Checked
        opcoes.IncluirAssiduidadeECTApenas = Me.rbtnApenas.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
