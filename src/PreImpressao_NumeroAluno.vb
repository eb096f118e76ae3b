''' <summary>
''' Records how students are numbered on the printout. On load it preselects rbtnProcesso or
''' rbtnOrdem according to the NumPautaTurmaProcesso config flag. Print later turns the current
''' choice into a NumeroAluno value in opcoes.
''' </summary>
Public Class PreImpressao_NumeroAluno
    Implements ImPrePrintable

    Public Enum NumeroAluno
        Processo
        OrdemTurma
    End Enum

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Processo is written first as the default, so opcoes gets a value even if neither radio
        ' button is checked.
        opcoes.NumeroAluno = NumeroAluno.Processo

        If rbtnOrdem.Checked Then
            opcoes.NumeroAluno = NumeroAluno.OrdemTurma
        End If
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub PreImpressao_NumeroAluno_Load(sender As Object, e As EventArgs) Handles Me.Load
        If ApplicationHelper.GetFromApplication.Config.NumPautaTurmaProcesso Then
            rbtnProcesso.Checked = True
        Else
            rbtnOrdem.Checked = True
        End If
    End Sub

End Class
