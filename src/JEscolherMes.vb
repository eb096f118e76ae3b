''' <summary>
''' Lets the user pick a month from DT_Meses and hands that choice, plus four option checkboxes,
''' back to the caller through PodeImprimir. DT_Meses must be set before PopulateForm. The print
''' click then checks the month, calls the callback if one is set, and closes the form.
''' </summary>
Public Class JEscolherMes
    Inherits InovarMais.Core.Web.FormBase

    ''' <summary>
    ''' Arguments are the month key, the shown month name, then the four checkbox states in
    ''' PopulateForm's flag order.
    ''' </summary>
    Public PodeImprimir As Action(Of Integer, String, Boolean, Boolean, Boolean, Boolean)

    <System.ComponentModel.Browsable(False)>
    Public Property DT_Meses As DataTable

    Public Sub PopulateForm(MostraFaltas As Boolean, MostraValidarHoras As Boolean, MostraTodasTurmas As Boolean, MostraExcel As Boolean)
        CkbFaltasRecuperadas.Visible = MostraFaltas
        chkNumHoras.Visible = MostraValidarHoras
        chkTodasTurmas.Visible = MostraTodasTurmas
        chkExcel.Visible = MostraExcel
        Gui.FillCombo(Me.cmbNomeMes, DT_Meses, "Mes", "PK_Mes")
        ' Clearing the selection forces an explicit choice, because the print click rejects an
        ' empty selection.
        Me.cmbNomeMes.SelectedItem = Nothing
    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Dispose()
        Me.Close()
    End Sub
    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click


        If Me.cmbNomeMes.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o Mês.", "Mês para impressões")
            Me.cmbNomeMes.Focus()
            Return
        End If

        If Not PodeImprimir Is Nothing Then
            PodeImprimir(Me.cmbNomeMes.SelectedValue, Me.cmbNomeMes.GetItemText(Me.cmbNomeMes.SelectedItem), Me.CkbFaltasRecuperadas.Checked, Me.chkNumHoras.Checked, Me.chkTodasTurmas.Checked, Me.chkExcel.Checked)
        End If

        ' The form closes even when no callback was assigned.
        Me.Dispose()

        Me.Close()

    End Sub

End Class
