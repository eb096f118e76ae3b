' Pre-print panel whose Print writes the ckbImp check state to RegistoEmBranco on the shared
' options object; validation always returns an empty list.
Imports Gizmox.WebGUI.Forms


Public Class PreImpressao_RegistoEmBranco
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badDataList As New List(Of String)
        Return badDataList
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.RegistoEmBranco = Me.ckbImp.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
