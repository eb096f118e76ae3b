''' <summary>
''' Collects print options from checkboxes and, when the print button is clicked, closes the form
''' and passes them to a callback the caller sets beforehand. Two class-scope checkboxes clear each
''' other, and PopulateForm controls whether they appear.
''' </summary>
Public Class JEscolherDadosP110
    ''' <summary>
    ''' Receives the seven checkbox states in the order passed below; the first is the all-classes
    ''' choice.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Me.Dispose()
        Me.Close()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(CkbTodasTurmas.Checked, chkWord.Checked, chkExcel.Checked, chkMediaCursoDecLei139.Checked, chkAverbamento.Checked, chkSemFaltas.Checked, chkModulos.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Checking one box clears the other, but unchecking never sets the other, so both can end
    ''' unchecked.
    ''' </summary>
    Private Sub CkbTurmaSelecionada_CheckedChanged(sender As Object, e As EventArgs) Handles CkbTurmaSelecionada.CheckedChanged
        If CkbTurmaSelecionada.Checked Then
            CkbTodasTurmas.Checked = False
        End If
    End Sub

    Private Sub CkbTodasTurmas_CheckedChanged(sender As Object, e As EventArgs) Handles CkbTodasTurmas.CheckedChanged
        If CkbTodasTurmas.Checked Then
            CkbTurmaSelecionada.Checked = False
        End If
    End Sub

    Sub PopulateForm(MostraBotaoTodasTurmas As Boolean)
        CkbTodasTurmas.Visible = MostraBotaoTodasTurmas
        CkbTurmaSelecionada.Visible = MostraBotaoTodasTurmas
    End Sub

    Private Sub JEscolherDadosP110_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        MyBase.Dispose()
    End Sub
End Class
