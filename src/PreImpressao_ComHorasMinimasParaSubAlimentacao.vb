' Copies one radio button's state, whether a minimum number of hours applies to the meal
' allowance, into the print options; BadDataOn never reports errors and OpcionalMethod does
' nothing.
Imports Gizmox.WebGUI.Forms
Imports InovarServices

Public Class PreImpressao_ComHorasMinimasParaSubAlimentacao
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim errorList As New List(Of String)
        Return errorList
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComHorasMinimasParaSubsidioAlimentacao = Me.rbtnComMinimoHoras.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
