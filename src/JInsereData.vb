' Date-entry dialog whose text box mirrors the calendar in dd-mm-yyyy form and returns the chosen
' text through the NovaData callback. PopulateForm should run first: it sets whether a date is
' required and seeds the calendar. OK and delete close the form before invoking the callback.
Imports InovarMais.Core.Extensions

Public Class JInsereData
    Public NovaData As Action(Of String)
    Private sUtil As New InovarServices.GLOBAL_.UtilService
    Private _obrigatoria As Boolean

    ''' <summary>
    ''' Uses the current date and time when data is empty or fails EData, and hides delete for
    ''' required dates.
    ''' </summary>
    Public Sub PopulateForm(obrigatoria As Boolean, Optional data As String = "")
        _obrigatoria = obrigatoria
        btnDel.Visible = Not obrigatoria

        If sUtil.EData(data) Then
            calendar.Value = CDate(data)
        Else
            calendar.Value = Now
        End If

        txtData.Text = calendar.Value.To_ddmmyyyy_ZeroPadded
        txtData.Focus()

    End Sub

    Private Sub calendar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles calendar.ValueChanged
        txtData.Text = calendar.Value.To_ddmmyyyy_ZeroPadded
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        ' Detaches the closing handler so its extra Dispose does not run, then reports an empty
        ' string.
        RemoveHandler FormClosing, AddressOf Me.JInsereData_FormClosing
        Me.Close()
        Me.Dispose()
        If Not NovaData Is Nothing Then
            NovaData("")
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim isValid As Boolean = sUtil.EData(txtData.Text)
        ' A required date must be valid, but an invalid optional one is cleared and reported as
        ' empty.
        If _obrigatoria AndAlso isValid = False Then
            MyMsg.W("Data inválida!" & vbCrLf & "Formato da data: dd-mm-aaaa.")
            Return
        End If

        If isValid = False Then
            txtData.Text = ""
        End If
        RemoveHandler FormClosing, AddressOf Me.JInsereData_FormClosing
        Me.Close()
        Me.Dispose()

        If Not NovaData Is Nothing Then
            NovaData(txtData.Text)
        End If
    End Sub

    Private Sub txtData_EnterKeyDown(ByVal objSender As System.Object, ByVal objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtData.EnterKeyDown
        btnOK.PerformClick()
    End Sub

    ''' <summary>
    ''' Disposes the form when it is closed by any route other than OK or delete.
    ''' </summary>
    Private Sub JInsereData_FormClosing(ByVal sender As System.Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub btnHoje_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHoje.Click
        calendar.Value = Today
    End Sub
End Class
