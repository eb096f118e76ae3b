''' <summary>
''' A picker dialog. PopulateForm fills the combo from a dictionary. The print button checks that an
''' item and a format are chosen, then closes and disposes the form. Finally it passes the selected
''' key and value, the format, the hours checkbox and two fixed flags to the Escolheu callback.
''' </summary>
Public Class JEscolhe_EB085

    Inherits InovarMais.Core.Web.FormBase
    Public Sub PopulateForm(Of TKey, TValue)(dict As Generic.Dictionary(Of TKey, TValue), Optional titulo As String = "Mês")
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        Me.Text = titulo.ToUpper

        ' The dictionary's Key and Value columns are read back later from the selected
        ' DataRowView.
        Gui.FillCombo(Me.cmb, dict.ToDataTable, "Value", "Key")
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Arguments are: key, value, format, hours flag, abbreviation flag, reasons flag.
    ''' </summary>
    Public Escolheu As Action(Of Object, Object, InovarMais.Core.Shared.DownloadContentType, Boolean, Boolean, Boolean)
    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        If cmb.SelectedItem Is Nothing Then
            MyMsg.W("Selecção inválida")
            Exit Sub
        End If
        'valida o formato
        If Not Me.rbtExcel.Checked AndAlso Not Me.rbtPDF.Checked Then
            MyMsg.W("Tem que selecionar um formato.")
            Exit Sub
        End If
        'obtem o formato
        Dim formato As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.PDF
        ' PDF stays the default; Excel replaces it only when its radio button is checked.
        If Me.rbtExcel.Checked Then formato = InovarMais.Core.Shared.DownloadContentType.Excel
        'obtem o selecionado
        Dim selReg As DataRowView = cmb.SelectedItem
        ' These flags are fixed, so the callback always receives True and False here.
        Dim comAbrev As Boolean = True
        Dim comMotivos As Boolean = False
        Me.Close()
        Me.Dispose()
        'raise event
        If Escolheu IsNot Nothing Then Escolheu(selReg("Key"), selReg("Value"), formato, Me.chkNumHoras.Checked, comAbrev, comMotivos)
    End Sub

    Private Sub JEscolhe_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
