''' <summary>
''' Collects print options and passes them to the caller through the Opcoes callback when Save is
''' clicked; the extra-pages checkbox is offered only when all students are chosen.
''' </summary>
Public Class JOpcoesEB229
    Inherits InovarMais.Core.Web.FormBase

    Public Opcoes As Action(Of PrePrintDTO)

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Me.Close()

        Me.Dispose()

        Dim reportets = New PrePrintDTO()
        reportets.TodosAlunos = rbtnSim.Checked
        reportets.IncluirAlunosSemRegisto = ckbIncluirPaginasAlunosSemRegisto.Checked


        If (Opcoes IsNot Nothing) Then
            Opcoes(reportets)
        End If

    End Sub

    Private Sub rbtn_CheckedChanged(sender As Object, e As EventArgs) Handles rbtnSim.CheckedChanged, rbtnNao.CheckedChanged
        ckbIncluirPaginasAlunosSemRegisto.Visible = rbtnSim.Checked
        ' Clearing it here keeps a hidden checkbox from reaching the DTO as checked.
        If rbtnNao.Checked Then
            ckbIncluirPaginasAlunosSemRegisto.Checked = False
        End If
    End Sub

End Class
