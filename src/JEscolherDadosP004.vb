''' <summary>
''' Lets the user choose print options and a calculation date, then closes itself and passes the
''' choices to the caller through PodeImprimir.
''' </summary>
Public Class JEscolherDadosP004

    ''' <summary>
    ''' Takes, in order: escalão, NEE, repeater, Word, calculation date, all classes and Excel
    ''' flags.
    ''' </summary>
    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean, Boolean, DateTime, Boolean, Boolean)

    Public Sub PopulateForm(MostraTodasTurmas As Boolean)
        chkTodasTurmas.Visible = MostraTodasTurmas
    End Sub

    Private Sub BtImprimir_Click(sender As Object, e As System.EventArgs) Handles BtImprimir.Click

        Dim dataCalculo As DateTime = DateTime.Now.Date
        ' The date stays today unless a radio button picks September 1 or 15 of the session's
        ' school year.
        If rbt1Set.Checked Then
            dataCalculo = New DateTime(SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro, 9, 1).Date
        End If

        If rbt15Set.Checked Then
            dataCalculo = New DateTime(SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro, 9, 15).Date
        End If

        ' Detached so closing here does not also run the FormClosing handler's Dispose.
        RemoveHandler Me.FormClosing, AddressOf JEscolherDadosP004_FormClosing

        Me.Close()
        Me.Dispose()
        If PodeImprimir IsNot Nothing Then
            PodeImprimir.Invoke(CkbEscalao.Checked, chkNEE.Checked, chkRepetente.Checked, chkWord.Checked, dataCalculo, chkTodasTurmas.Checked, chkExcel.Checked)
        End If
    End Sub

    Private Sub JEscolherDadosP004_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

End Class
