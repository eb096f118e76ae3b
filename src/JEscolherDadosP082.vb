''' <summary>
''' Print-options dialog choosing between the selected student and all students; printing is refused
''' until one is ticked, then the dialog closes and calls the caller's PodeImprimir with the
''' all-students flag and the date/time option.
''' </summary>
Public Class JEscolherDadosP082
    Public PodeImprimir As Action(Of Boolean, Boolean)

    Private Sub BtImprimir_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click
        ' Checking either box only clears its partner, so both may be clear; this check keeps the
        ' dialog open in that case.
        If CkbAlunoSeleccionado.Checked = False AndAlso CkbTodosAlunos.Checked = False Then
            MyMsg.W("Não indicou o tipo de impressão", "Validação")
            Exit Sub
        End If

        Me.Dispose()
        Me.Close()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(CkbTodosAlunos.Checked, chkDataHora.Checked)
        End If
    End Sub

    Private Sub CkbAlunoSeleccionado_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CkbAlunoSeleccionado.CheckedChanged
        If CkbAlunoSeleccionado.Checked Then
            CkbTodosAlunos.Checked = False
        End If
    End Sub

    Private Sub CkbTodosAlunos_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CkbTodosAlunos.CheckedChanged
        If CkbTodosAlunos.Checked Then
            CkbAlunoSeleccionado.Checked = False
        End If
    End Sub
End Class
