''' <summary>
''' Pre-print option panel that asks whether the printout should include all of the class's
''' subjects. BadDataOn reports an error while neither radio button is checked, and Print then
''' stores the "Sim" choice in the shared options object.
''' </summary>
Public Class PreImpressao_DisciplinasTodas
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim lstErros As New List(Of String)

        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then lstErros.Add("Tem que selecionar se pretende que a impressão contenha, ou não, as disciplinas todas da turma.")

        Return lstErros

    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.TodasDisciplinasDaTurma = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
