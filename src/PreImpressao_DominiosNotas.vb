' Pre-print panel for whether the printout shows domains and, if so, their grades.
Imports Gizmox.WebGUI.Common.Resources

Public Class PreImpressao_DominiosNotas
    Inherits Gizmox.WebGUI.Forms.UserControl
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim lstErros As New List(Of String)

        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then lstErros.Add("Tem que selecionar se pretende que a impressão contenha, ou não, notas dos domínios.")

        Return lstErros

    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' MostraNotaDoDominio is read from rbtnMostraNota even when gbComNotas is disabled.
        opcoes.MostraDominio = rbtnSim.Checked
        opcoes.MostraNotaDoDominio = rbtnMostraNota.Checked
    End Sub

    ''' <summary>
    ''' The grades group is usable only while "Sim" is checked, and it follows every change of that
    ''' button.
    ''' </summary>
    Private Sub rbtnSim_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbtnSim.CheckedChanged
        Me.gbComNotas.Enabled = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
