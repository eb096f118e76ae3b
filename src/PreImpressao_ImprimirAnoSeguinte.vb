''' <summary>
''' Pre-print option that requires a Sim or Nao choice, then sets the flag for showing the next
''' school year from Sim.
''' </summary>
Public Class PreImpressao_ImprimirAnoSeguinte
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim buf As New List(Of String)

        ' A message is added only when neither button is checked; any choice returns an empty
        ' list.
        If rbtnNao.Checked = False AndAlso rbtnSim.Checked = False Then
            buf.Add("Tem que selecionar se pretende, ou não, que a impressão contenha informações do ano letivo seguinte.")
        End If
        Return buf
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Only Sim is read, so choosing Nao gives False.
        opcoes.MostraAnoLectivoSeguinte = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param As Object()) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
