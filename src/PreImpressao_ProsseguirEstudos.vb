' Pre-print option panel whose Print copies the rbtnSim check state into ProsseguirEstudos on the
' shared options object; BadDataOn always returns an empty list, so this panel never reports bad
' input.
Imports Gizmox.WebGUI.Forms


Public Class PreImpressao_ProsseguirEstudos
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim badDataList As New List(Of String)
        Return badDataList
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ProsseguirEstudos = rbtnSim.Checked
    End Sub

    ''' <summary>
    ''' Checks rbtnNao on load as the starting choice.
    ''' </summary>
    Private Sub PreImpressao_Cargos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rbtnNao.Checked = True
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
