' A print-options dialog in which three checkboxes (selected module, all modules, all disciplines)
' clear one another when checked. The print button hands the checkbox states to the caller's
' PodeImprimir callback, then closes and disposes the form.
Imports Gizmox.WebGUI.Forms

Public Class JEscolherDadosP003
#Region "Declarações"
    Private ServicoEpRecup As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService
#End Region

    ''' <summary>
    ''' The arguments arrive in this order: chkTodasDisciplinas, CkTodasOsModulos, CkSoPositivas,
    ''' ckTodasNotas, chkMostraLivroFolha, chkExcel, chkImprimeDataImpressao.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)

    Private Sub CkModuloSeleccionado_CheckedChanged(ByVal sender As System.Object, e As EventArgs) Handles CkModuloSeleccionado.CheckedChanged
        ' Only checking clears the other two, so the user can still leave all three unchecked.
        If Me.CkModuloSeleccionado.Checked = True Then
            Me.CkTodasOsModulos.Checked = False
            Me.chkTodasDisciplinas.Checked = False
        End If
    End Sub

    Private Sub CkTodasOsModulos_CheckedChanged(ByVal sender As System.Object, e As EventArgs) Handles CkTodasOsModulos.CheckedChanged
        If Me.CkTodasOsModulos.Checked = True Then
            Me.CkModuloSeleccionado.Checked = False
            Me.chkTodasDisciplinas.Checked = False
        End If
    End Sub

    Public Sub PopulateForm(ByVal MostraDataImpressao As Boolean)
        Me.Cursor = Cursors.WaitCursor
        ' A hidden checkbox still passes its current Checked value to the callback.
        Me.chkImprimeDataImpressao.Visible = MostraDataImpressao
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub BtImprimir_Click(ByVal sender As System.Object, e As EventArgs) Handles BtImprimir.Click
        If Not Me.PodeImprimir Is Nothing Then
            Me.PodeImprimir.Invoke(
                    Me.chkTodasDisciplinas.Checked,
                    Me.CkTodasOsModulos.Checked,
                    Me.CkSoPositivas.Checked,
                    Me.ckTodasNotas.Checked,
                    Me.chkMostraLivroFolha.Checked,
                    Me.chkExcel.Checked,
                    Me.chkImprimeDataImpressao.Checked
                 )
        End If

        ' The form closes and disposes even when no callback was set, so nothing is printed then.
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub chkTodasDisciplinas_CheckedChanged(sender As Object, e As EventArgs) Handles chkTodasDisciplinas.CheckedChanged
        If Me.chkTodasDisciplinas.Checked = True Then
            Me.CkTodasOsModulos.Checked = False
            Me.CkModuloSeleccionado.Checked = False
        End If
    End Sub
End Class
