Public Class JEscolherDadosP017

    '*** EVENTOS
    ' Delegado para a execução do método de impressão
    Public PodeImprimir As Action(Of Boolean, Boolean)

    ''' <summary>
    ''' The handler is removed first so Close does not dispose the form through FormClosing; Dispose
    ''' then runs once, explicitly.
    ''' </summary>
    Private Sub BtImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtImprimir.Click
        '*** Remove o manipulador que liberta o formulário ao fechar
        RemoveHandler Me.FormClosing, AddressOf JEscolherDadosP017_FormClosing
        Me.Close()
        Dispose()

        '*** Executa o método delegado de impressão
        If PodeImprimir IsNot Nothing Then
            ' Only chkModulo is passed, so clearing both calculation boxes prints the same as
            ' choosing subject averages.
            PodeImprimir.Invoke(CkbMediaGlobal.Checked, chkModulo.Checked)
        End If

    End Sub
    Private Sub chkDisciplinas_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisciplinas.CheckedChanged
        If chkDisciplinas.Checked Then
            chkModulo.Checked = False
        End If
    End Sub

    Private Sub chkModulo_CheckedChanged(sender As Object, e As EventArgs) Handles chkModulo.CheckedChanged
        If chkModulo.Checked Then
            chkDisciplinas.Checked = False
        End If
    End Sub

    Private Sub JEscolherDadosP017_FormClosing(ByVal sender As System.Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

End Class
