' Pre-print option panel whose Print copies the rbtnSim check state into the shared options
' object; nothing here sets a starting choice.
Imports Gizmox.WebGUI.Forms


Public Class PreImpressao_QuestionariosPaginaSeguinte
    Implements ImPrePrintable

    ''' <summary>
    ''' A fresh empty list on each call means no input on this panel blocks printing.
    ''' </summary>
    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badDataList As New List(Of String)
        Return badDataList
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.QuestionariosPaginaSeguinte = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
