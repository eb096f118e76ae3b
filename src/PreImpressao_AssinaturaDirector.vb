' Offers the director's signature choice before printing. Print copies the Sim button into
' ComAssinaturaDirector, and BadDataOn always returns an empty list, so any state passes.
Imports Gizmox.WebGUI.Forms

Public Class PreImpressao_AssinaturaDirector
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New Generic.List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' An unchecked Sim gives False, even when no button is checked.
        opcoes.ComAssinaturaDirector = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
