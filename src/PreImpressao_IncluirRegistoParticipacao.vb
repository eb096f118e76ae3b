' A pre-print panel with a yes/no radio pair for including the participation record. Both
' validation and the Load handler guard against neither button being selected.
Imports InovarDal.Orm

Public Class PreImpressao_IncluirRegistoParticipacao
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lsMsg As New List(Of String)
        ' Printing is blocked only when neither radio button is selected.
        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then
            lsMsg.Add("Tem que selecionar se pretende a impressão com ou sem registo de participação")
        End If

        Return lsMsg
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.IncluirRegistoParticipacao = Me.rbtnSim.Checked
    End Sub
    Private Sub PreImpressao_Cargos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The panel defaults to "no" on load, so it normally starts with a valid choice.
        If Not rbtnSim.Checked AndAlso Not rbtnNao.Checked Then
            rbtnNao.Checked = True
        End If

    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
