' Keeps a nullable date behind a masked text box. Populate sets the starting value and options. A
' click opens MyMsg.Date with SetDate as its callback, and SetDate updates the text, the stored
' date and the optional notifier.
Imports InovarMais.Core.Extensions

Public Class DateLabel
    Inherits Gizmox.WebGUI.Forms.UserControl

    Dim _date As DateTime?
    Dim _action As Action(Of DateTime?)
    Dim _allowNull As Boolean

    Const EMPTY_DATE_STRING As String = "__-__-____"

    Public Sub Populate(initialDate As DateTime?, Optional allowNull As Boolean = True, Optional onSetDateAction As Action(Of DateTime?) = Nothing)
        _date = initialDate
        _allowNull = allowNull
        _action = onSetDateAction
        Me.msktxtDate.Text = If(initialDate.HasValue, initialDate.To_ddmmyyyy_ZeroPadded(""), EMPTY_DATE_STRING)
    End Sub

    Public Function GetDate() As DateTime?
        Return _date
    End Function

    Private Sub msktxtDate_Click(sender As Object, e As EventArgs) Handles msktxtDate.Click
        ' The prompt gets the current text and a required flag, the inverse of _allowNull. Its
        ' answer comes back through SetDate, not as a return value.
        MyMsg.Date(Not _allowNull, msktxtDate.Text, AddressOf SetDate)
    End Sub
    Private Sub SetDate(data As String)
        ' A blank answer resets the text to the placeholder and clears _date without invoking
        ' _action. Only a non-blank answer notifies the caller, after _date is parsed.
        If String.IsNullOrWhiteSpace(data) Then
            Me.msktxtDate.Text = EMPTY_DATE_STRING
            _date = Nothing
        Else
            Me.msktxtDate.Text = data
            _date = data.ToDate
            If _action IsNot Nothing Then
                _action(_date)
            End If
        End If
    End Sub

End Class
