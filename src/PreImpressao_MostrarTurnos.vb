''' <summary>
''' A pre-print option control that copies rbtnSim's state into the PrePrintDTO's ComTurnos flag
''' when Print runs. BadDataOn always returns an empty list, so it never reports a problem, and on
''' load rbtnNao is checked, making False the default.
''' </summary>
Public Class PreImpressao_MostrarTurnos
    Implements ImPrePrintable

#Region "Methods"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Return New List(Of String)

    End Function

#End Region

#Region "Methods"

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComTurnos = rbtnSim.Checked
    End Sub

#End Region

    Private Sub PreImpressao_MostrarTurnos_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        rbtnNao.Checked = True
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        'NOTHING
    End Sub

End Class
