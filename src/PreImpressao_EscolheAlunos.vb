''' <summary>
''' Lets the user choose which students to print and, when printing, records that choice as a Tipo
''' value in the shared options object; it never reports invalid data.
''' </summary>
Public Class PreImpressao_EscolheAlunos
    Implements ImPrePrintable

    Enum Tipo
        AlunoSelecionado
        TodosAlunos
        TodosAlunosTurma
        IntervaloProcessos
    End Enum

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        If rbSelecionado.Checked Then
            opcoes.EscolheAlunos_Tipo = Tipo.AlunoSelecionado
        ElseIf rbTodos.Checked Then
            opcoes.EscolheAlunos_Tipo = Tipo.TodosAlunos
        Else
            opcoes.EscolheAlunos_Tipo = Tipo.TodosAlunosTurma
        End If
    End Sub

    Private Sub PreImpressao_EscolheAlunos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
