''' <summary>
''' Implements the ImPrePrintable option panel for the level-4-students filter. BadDataOn returns
''' one message when neither rbtnSim nor rbtnNao is checked. Print copies rbtnSim's checked state
''' into the PrePrintDTO's Alunos4Nivel, so with no selection it writes False.
''' </summary>
Public Class PreImpressao_Alunos4Nivel
    Implements ImPrePrintable


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim t As List(Of String) = New List(Of String)

        If Me.rbtnNao.Checked = False AndAlso Me.rbtnSim.Checked = False Then
            t.Add("Tem que selecionar se pretende que a impressão contenha, ou não, apenas os alunos do nível 4.")
        End If

        Return t
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.Alunos4Nivel = Me.rbtnSim.Checked
    End Sub


    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
