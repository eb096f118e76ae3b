''' <summary>
''' Collects a month, a class-ordering option and which absence kinds to include, then passes them
''' to the PodeImprimir callback. The caller sets DT_Meses before calling PopulateForm, which binds
''' the months with Mes shown and PK_Mes as value. The print click checks the input, invokes the
''' callback if one is set, and then disposes and closes the form.
''' </summary>
Public Class JEscolherDadosP069

    Public PodeImprimir As Action(Of Integer, String, Boolean, Boolean, Boolean)
    Private _DT_Meses As DataTable

    <System.ComponentModel.Browsable(False)>
    Public Property DT_Meses As DataTable
        Get
            Return Me._DT_Meses
        End Get
        Set(value As DataTable)
            Me._DT_Meses = value
        End Set
    End Property

    Public Sub PopulateForm()
        If Vars.SingularCases.GetManager.EscolaProfissionalIxtalor() Then
            ' For that school, the ordering box starts as the inverse of the NumPautaTurmaProcesso
            ' setting.
            Me.chkOrdemNaTurma.Checked = Not ApplicationHelper.GetFromApplication().Config_profissional.NumPautaTurmaProcesso
        End If

        Gui.FillCombo(Me.cmbNomeMes, Me.DT_Meses, "Mes", "PK_Mes")
        ' With no month selected, the user must pick one, which the print check enforces.
        Me.cmbNomeMes.SelectedItem = Nothing
    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        MyBase.Dispose()
        MyBase.Close()
    End Sub

    Private Sub BtGravar_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        If Me.cmbNomeMes.SelectedItem Is Nothing Then
            MyMsg.W("Não indicou o Mês.", "Mês para impressões")
            Me.cmbNomeMes.Focus()
            Exit Sub
        ElseIf Not Me.chkFI.Checked AndAlso Not Me.chkFJ.Checked Then
            MyMsg.W("Não indicou o tipo de falta.", "Mês para impressões")
            Exit Sub
        End If

        If PodeImprimir IsNot Nothing Then
            ' The month is passed as its key from SelectedValue and its display text.
            PodeImprimir.Invoke(CInt(Me.cmbNomeMes.SelectedValue), Me.cmbNomeMes.GetItemText(Me.cmbNomeMes.SelectedItem), Me.chkOrdemNaTurma.Checked, Me.chkFI.Checked, Me.chkFJ.Checked)
        End If

        MyBase.Dispose()
        MyBase.Close()
    End Sub

End Class
