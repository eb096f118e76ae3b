' A Gizmox WebGUI dialog that, on the print button's click, closes itself and hands four checkbox
' states to a caller-supplied callback.
Imports Gizmox.WebGUI.Forms

Public Class JEscolherDadosP058

    ''' <summary>
    ''' Receives, in order, CkbProtocoloseleccionado, chkWord, chkPrimOutorgEmpresa and
    ''' chkPaginacaoSeguraFrenteVerso states.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean)

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Me.Dispose()
        Me.Close()

        ' If no callback was assigned, the click only closes the dialog.
        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(CkbProtocoloseleccionado.Checked, chkWord.Checked, chkPrimOutorgEmpresa.Checked, chkPaginacaoSeguraFrenteVerso.Checked)
        End If
    End Sub

    Public Sub PopulateForm()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub
End Class
