''' <summary>
''' Asks whether the print should include statistics. BadDataOn returns one message while neither
''' rbtnSim nor rbtnNao is checked. Print copies rbtnSim.Checked into opcoes.Estatistica, so
''' anything but "Sim", unanswered included, gives False.
''' </summary>
Public Class PreImpressao_Estatistica
    Implements ImPrePrintable

#Region "ImPrePrintable Members"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim list As New List(Of String)
        If rbtnNao.Checked = False AndAlso rbtnSim.Checked = False Then
            list.Add("Tem que selecionar se pretende que a impressão contenha, ou não, a estatística.")
        End If
        Return list
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        opcoes.Estatistica = rbtnSim.Checked

    End Sub

#End Region

#Region "ImPrePrintable Members"


    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

#End Region

End Class
