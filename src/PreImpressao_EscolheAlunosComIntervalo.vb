''' <summary>
''' Lets the user choose which students a print run covers: the selected student, all students, all
''' students in the class, or a range of process numbers. BadDataOn returns an empty list unless the
''' range option is checked and a bound converts to zero. Print writes the chosen option, and for a
''' range both bounds, into the options object it is given.
''' </summary>
Public Class PreImpressao_EscolheAlunosComIntervalo
    Implements ImPrePrintable


    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lst As New List(Of String)
        If rbIntervalo.Checked Then
            ' A bound that converts to zero marks the range as invalid; any other pair of values
            ' passes this check.
            If CInteger(txtMin.Text.Trim) = 0 OrElse CInteger(txtMax.Text.Trim) = 0 Then
                lst.Add("Números de processo inválidos.")
            End If
        End If
        Return lst
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' If no radio button is checked, opcoes is left unchanged.
        If rbSelecionado.Checked Then
            opcoes.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.AlunoSelecionado
        ElseIf rbTodos.Checked Then
            opcoes.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.TodosAlunos
        ElseIf rbTodosTurma.Checked Then
            opcoes.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.TodosAlunosTurma
        ElseIf rbIntervalo.Checked Then
            opcoes.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.IntervaloProcessos
            ' The tuple holds the minimum first and the maximum second, converted the same way as
            ' in BadDataOn.
            opcoes.IntervaloNumerosProcesso = New Tuple(Of Integer, Integer)(CInteger(txtMin.Text.Trim), CInteger(txtMax.Text.Trim))
        End If
    End Sub

    Private Sub PreImpressao_EscolheAlunos_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub rb_CheckedChanged(sender As Object, e As EventArgs) Handles rbIntervalo.CheckedChanged, rbTodos.CheckedChanged, rbSelecionado.CheckedChanged, rbTodosTurma.CheckedChanged
        ' All four buttons share this handler, so the range panel is shown only while the range
        ' option is checked.
        pnlIntervalo.Visible() = rbIntervalo.Checked
    End Sub
End Class
