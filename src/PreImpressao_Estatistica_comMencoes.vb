' Validates and records whether a print includes statistics and, if it does, whether grp_mencoes's
' aggregation option applies. Clicking Yes shows that group and clicking No hides it. Print writes
' ComAgregacaoMencoes only while the group is visible, so otherwise the DTO keeps its prior value.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms

Public Class PreImpressao_Estatistica_comMencoes
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lista As New Generic.List(Of String)
        ' Adds a single message when neither radio button is checked. An empty list means the
        ' choices are valid.
        If rbtnNao.Checked = False And rbtnSim.Checked = False Then
            lista.Add("Tem que selecionar se pretende que a impressão contenha, ou não, a estatística.")
        End If
        Return lista
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.Estatistica = rbtnSim.Checked
        If grp_mencoes.Visible Then
            opcoes.ComAgregacaoMencoes = rdb_simMencoes.Checked
        End If
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub rbtnSim_Click(sender As Object, e As EventArgs) Handles rbtnSim.Click
        If rbtnSim.Checked Then
            grp_mencoes.Visible = True
        End If
    End Sub

    Private Sub rbtnNao_Click(sender As Object, e As EventArgs) Handles rbtnNao.Click
        If rbtnNao.Checked Then
            grp_mencoes.Visible = False
        End If
    End Sub
End Class
