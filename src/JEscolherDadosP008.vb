Imports Gizmox.WebGUI.Forms
Public Class JEscolherDadosP008
    ''' <summary>
    ''' Caller-supplied callback that receives six checkbox states in this order: CkbModulos,
    ''' chkHorasANQ, chkWord, chkExcel, chkOrdemLecionados, chkValoresTempos.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)
    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        ' The form closes before the callback is invoked, so printing starts with the dialog
        ' already gone.
        Me.Close()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir(CkbModulos.Checked, chkHorasANQ.Checked, chkWord.Checked, chkExcel.Checked, chkOrdemLecionados.Checked, chkValoresTempos.Checked)
        End If
    End Sub

    Private Sub JEscolherDadosP008_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub chkExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkExcel.CheckedChanged
        ' Word and Excel are kept mutually exclusive, but unchecking one leaves the other
        ' unchanged, so both can be false.
        If chkExcel.Checked = True Then chkWord.Checked = False
    End Sub

    Private Sub chkWord_CheckedChanged(sender As Object, e As EventArgs) Handles chkWord.CheckedChanged
        If chkWord.Checked = True Then chkExcel.Checked = False

    End Sub

    Private Sub CkbModulos_CheckedChanged(sender As Object, e As EventArgs) Handles CkbModulos.CheckedChanged
        ' Hiding chkOrdemLecionados does not clear it, so its checked state is still passed to the
        ' callback.
        chkOrdemLecionados.Visible = CkbModulos.Checked
    End Sub
End Class
