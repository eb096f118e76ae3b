''' <summary>
''' Pre-print option that requires a Sim or Nao choice, then sets the print-without-data flag from
''' Sim.
''' </summary>
Public Class PreImpressao_ImpressaoSemDados
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim buf As New List(Of String)

        ' A message is added only when neither button is checked, so any choice gives an empty
        ' list.
        If rbtnNao.Checked = False AndAlso rbtnSim.Checked = False Then
            buf.Add("Tem que selecionar se pretende a impressão com ou sem dados.")
        End If
        Return buf
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Only Sim is read, so choosing Nao gives False.
        opcoes.ImpressaoSemDados = rbtnSim.Checked

    End Sub

    Public Sub OpcionalMethod(ByVal param As Object()) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
