''' <summary>
''' Print-options dialog: two checkboxes form an either-or choice between one discipline and all
''' disciplines, and the print button closes the dialog before passing both choices to the caller's
''' PodeImprimir callback.
''' </summary>
Public Class JEscolherDadosP081
    Public PodeImprimir As Action(Of Boolean, Boolean)

    Private Sub BtFechar_Click(sender As System.Object, e As System.EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub CkDisciplinaSeleccionada_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CkDisciplinaSeleccionada.CheckedChanged
        ' Only a newly checked box clears its partner, so both can end up clear; the callback then
        ' receives False, just as when the selected discipline is chosen.
        If CkDisciplinaSeleccionada.Checked Then
            CkTodasAsDisciplinas.Checked = False
        End If
    End Sub

    Private Sub CkTodasAsDisciplinas_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CkTodasAsDisciplinas.CheckedChanged
        If CkTodasAsDisciplinas.Checked Then
            CkDisciplinaSeleccionada.Checked = False
        End If
    End Sub

    Private Sub BtImprimir_Click(sender As System.Object, e As System.EventArgs) Handles BtImprimir.Click
        Me.Dispose()
        Me.Close()

        If PodeImprimir IsNot Nothing Then
            PodeImprimir(Me.CkTodasAsDisciplinas.Checked, Me.chkAlunosInscritos.Checked)
        End If
    End Sub
End Class
