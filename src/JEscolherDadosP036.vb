' Lets the user choose what to print: the selected student or all students, optionally with the
' course subjects. The two student boxes are kept mutually exclusive by their CheckedChanged
' handlers. The print button requires at least one option, closes the form, then passes the
' all-students and subjects flags to the PodeImprimir callback. The caller must assign that
' callback beforehand, or closing the form prints nothing.
Imports Gizmox.WebGUI.Forms

Public Class JEscolherDadosP036

    'Declaração Objectos de Serviços
    Dim ServicoEpRecup As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService

    Public PodeImprimir As Action(Of Boolean, Boolean)

    Private Sub BtGravar_Click(sender As Object, e As System.EventArgs) Handles BtImprimir.Click

        ' The warning appears only when all three boxes are clear, so ticking only the subjects
        ' box is accepted.
        If chkAlunoSeleccionado.Checked = False And chkTodosAlunos.Checked = False And chkDisciplinasCurso.Checked = False Then
            MyMsg.W("Não indicou a opção", "Impressões")
            Return

        End If

        Me.Dispose()
        Me.Close()

        If PodeImprimir IsNot Nothing Then
            ' Only two flags are passed, so a selected-student request reaches the caller as a
            ' False first argument.
            PodeImprimir(chkTodosAlunos.Checked, chkDisciplinasCurso.Checked)
        End If

    End Sub

    Sub PopulateForm()

        Me.Cursor = Cursors.WaitCursor

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub BtFechar_Click(sender As Object, e As System.EventArgs)

        Me.Dispose()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Ticking either student box clears the other, but unticking does not tick its partner, so
    ''' both may be clear.
    ''' </summary>
    Private Sub chkTodosAlunos_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodosAlunos.CheckedChanged
        If chkTodosAlunos.Checked = True Then
            chkAlunoSeleccionado.Checked = False
        End If
    End Sub

    Private Sub chkAlunoSeleccionado_CheckedChanged(sender As Object, e As EventArgs) Handles chkAlunoSeleccionado.CheckedChanged
        If chkAlunoSeleccionado.Checked = True Then
            chkTodosAlunos.Checked = False
        End If
    End Sub
End Class
