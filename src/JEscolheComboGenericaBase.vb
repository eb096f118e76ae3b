' A picker dialog with one combo box. The base form shows an upper-cased title and a message, and
' its OK button closes and disposes the form before asking the subclass to report the chosen item.
' Each subclass fills the combo from its own data source: either a typed sequence or a DataTable.
' When there is data, it selects the first entry and enables the combo; when there is none, it
' disables the combo. Because the callback fires only for an enabled combo with a selection, an
' empty fill means OK reports nothing.
#Region " Imports "

Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarServices

#End Region

Public Class JEscolheComboGenerica(Of T)
    Inherits JEscolheComboGenericaBase

    #Region " Properties "
    Public Property OnEscolheuItem As Action(Of T)
    #End Region

    #Region " Général "

    Protected Overrides Sub EnviaItemSeleccionado()
        If OnEscolheuItem IsNot Nothing Then
            ' A disabled combo means PreencheCombo found no data, so no item is reported even if
            ' one is still shown.
            If Me.cmbDados.Enabled AndAlso Me.cmbDados.SelectedItem IsNot Nothing Then
                OnEscolheuItem.Invoke(DirectCast(Me.cmbDados.SelectedItem, T))
            End If
        End If
    End Sub

    Public Sub PreencheCombo(Dados As IEnumerable(Of T), DisplayField As String, ValueField As String)

        If Dados.HasItems() Then
            Gui.FillCombo(Me.cmbDados, Dados, DisplayField, ValueField)
            Me.cmbDados.TrySetAutoDropDownWidthAccurate(0)
            ' Preselecting the first entry means pressing OK without touching the combo still
            ' reports an item.
            Me.cmbDados.SelectedIndex = 0
            Me.cmbDados.Enabled = True
        Else
            Me.cmbDados.Enabled = False
        End If

    End Sub

    #End Region

End Class

Public Class JEscolheComboGenericaDT
    Inherits JEscolheComboGenericaBase

#Region " Properties "
    Public Property OnEscolheuItem As Action(Of DataRowView)
#End Region

#Region " Général "

    Protected Overrides Sub EnviaItemSeleccionado()
        If OnEscolheuItem IsNot Nothing Then
            If Me.cmbDados.Enabled AndAlso Me.cmbDados.SelectedItem IsNot Nothing Then
                ' TryCast gives Nothing rather than throwing when the selected item is not a
                ' DataRowView, so the callback can receive Nothing.
                OnEscolheuItem.Invoke(TryCast(Me.cmbDados.SelectedItem, DataRowView))
            End If
        End If
    End Sub

    Public Sub PreencheCombo(Dados As DataTable, DisplayField As String, ValueField As String)

        ' A null table and a table with zero rows are treated alike and leave the combo disabled.
        If Dados IsNot Nothing AndAlso Dados.Rows.Count > 0 Then
            Gui.FillCombo(Me.cmbDados, Dados, DisplayField, ValueField)
            Me.cmbDados.TrySetAutoDropDownWidthAccurate(0)
            Me.cmbDados.SelectedIndex = 0
            Me.cmbDados.Enabled = True
        Else
            Me.cmbDados.Enabled = False
        End If

    End Sub

#End Region

End Class

Partial Public MustInherit Class JEscolheComboGenericaBase
    Inherits FormBase

    Protected MustOverride Sub EnviaItemSeleccionado()
    
    #Region " Général "

    Public Sub PopulateForm(titulo As String, mensagem As String)
        ' A Nothing title throws on ToUpper.
        Me.Text = titulo.ToUpper
        Me.lblmsg.Text = mensagem
    End Sub

#End Region

#Region " Controles "

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
        Me.Dispose()
        ' The callback runs after Close and Dispose, so whatever it does happens once this form is
        ' already gone.
        EnviaItemSeleccionado()
    End Sub

#End Region

End Class
