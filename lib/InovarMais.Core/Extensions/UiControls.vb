Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Namespace InovarMais.Core.Extensions

    Partial Public Module UiExtensions

        Private ReadOnly _TextTemplates As New ConditionalWeakTable(Of Control, String)

        ''' <summary>
        ''' Fills the text of the control from its first text (a format with {0}, {1}, ...) and the
        ''' given values; later calls format the same first text again.
        ''' </summary>
        <Extension>
        Public Sub SetFormatText(ByVal gc As Gizmox.WebGUI.Forms.Control, ByVal ParamArray args() As Object)
            Dim c = TryCast(gc, Control)
            If c Is Nothing Then Return
            Dim template As String = Nothing
            If Not _TextTemplates.TryGetValue(c, template) Then
                template = c.Text
                _TextTemplates.Add(c, template)
            End If
            Try
                c.Text = String.Format(If(template, ""), args)
            Catch ex As FormatException
                c.Text = template
            End Try
        End Sub

        ''' <summary>Gives the control the focus, also when it is not yet shown: then it takes it as soon as it is.</summary>
        <Extension>
        Public Sub FocusSure(ByVal gc As Gizmox.WebGUI.Forms.Control)
            Dim c = TryCast(gc, Control)
            If c Is Nothing Then Return
            If c.CanFocus Then
                c.Focus()
            Else
                Dim handler As EventHandler = Nothing
                handler = Sub(s, e)
                              If c.CanFocus Then
                                  RemoveHandler c.VisibleChanged, handler
                                  c.Focus()
                              End If
                          End Sub
                AddHandler c.VisibleChanged, handler
            End If
        End Sub

        ''' <summary>Disposes every child control of the container and removes them.</summary>
        <Extension>
        Public Sub DisposeChildren(ByVal gc As Gizmox.WebGUI.Forms.Control)
            Dim c = TryCast(gc, Control)
            If c Is Nothing Then Return
            Dim children = c.Controls.Cast(Of Control)().ToList()
            c.Controls.Clear()
            For Each child In children
                child.Dispose()
            Next
        End Sub

        ''' <summary>Enables or disables each child control of the container (and their children when recursive).</summary>
        <Extension>
        Public Sub EnableDisableIndividualControls(ByVal gc As Gizmox.WebGUI.Forms.Control, ByVal recursive As Boolean, ByVal enabled As Boolean, ByVal includeLabels As Boolean)
            Dim c = TryCast(gc, Control)
            If c Is Nothing Then Return
            For Each child As Control In c.Controls
                If includeLabels OrElse Not TypeOf child Is Label Then
                    If recursive AndAlso child.HasChildren AndAlso (TypeOf child Is Panel OrElse TypeOf child Is GroupBox OrElse TypeOf child Is UserControl) Then
                        EnableDisableIndividualControls(TryCast(child, Gizmox.WebGUI.Forms.Control), recursive, enabled, includeLabels)
                    Else
                        child.Enabled = enabled
                    End If
                End If
            Next
        End Sub

        ''' <summary>Binds the combo to the source, with the value and display columns given.</summary>
        <Extension>
        Public Sub SetDataSource(ByVal cmb As ListControl, ByVal source As Object, ByVal valueMember As String, ByVal displayMember As String)
            cmb.DataSource = Nothing
            cmb.DisplayMember = displayMember
            cmb.ValueMember = valueMember
            cmb.DataSource = source
        End Sub

        ''' <summary>Binds the combo to the data (a table, view or list), showing displayMember and keeping valueMember as the value.</summary>
        <Extension>
        Public Sub FillCombo(ByVal cmb As ComboBox, ByVal data As Object, ByVal displayMember As String, ByVal valueMember As String)
            SetDataSource(cmb, data, valueMember, displayMember)
        End Sub

        ''' <summary>The selected value of the combo.</summary>
        <Extension>
        Public Function GetSelectedItem(ByVal cmb As ComboBox) As Object
            Return cmb.SelectedValue
        End Function

        ''' <summary>The named field of the selected item (a table row or an object's property).</summary>
        <Extension>
        Public Function GetSelectedItem(ByVal cmb As ComboBox, ByVal field As String) As Object
            Return GetSelectedItem(Of Object)(cmb, field, Nothing)
        End Function

        ''' <summary>The named field of the selected item, converted to T; the fallback when there is none.</summary>
        <Extension>
        Public Function GetSelectedItem(Of T)(ByVal cmb As ComboBox, ByVal field As String, ByVal fallback As T) As T
            Dim item = cmb.SelectedItem
            If item Is Nothing Then Return fallback
            Dim drv = TryCast(item, DataRowView)
            If drv IsNot Nothing Then
                If Not drv.Row.Table.Columns.Contains(field) Then Return fallback
                Return ConvertOr(drv(field), fallback)
            End If
            Dim dr = TryCast(item, DataRow)
            If dr IsNot Nothing Then
                If Not dr.Table.Columns.Contains(field) Then Return fallback
                Return ConvertOr(dr(field), fallback)
            End If
            Dim prop = item.GetType().GetProperty(field)
            If prop Is Nothing Then Return fallback
            Return ConvertOr(prop.GetValue(item, Nothing), fallback)
        End Function

        ''' <summary>
        ''' True when a SelectedValueChanged of the combo should be ignored: no value is selected,
        ''' or the value is not (yet) of type T, as while the combo is being bound; with
        ''' skipDefault also when the value is T's default.
        ''' </summary>
        <Extension>
        Public Function SkipSelectedValueChanged(Of T)(ByVal cmb As ComboBox, Optional ByVal skipDefault As Boolean = False) As Boolean
            Dim value = cmb.SelectedValue
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return True
            If Not TypeOf value Is T Then Return True
            If skipDefault AndAlso Object.Equals(value, CType(Nothing, T)) Then Return True
            Return False
        End Function

        ''' <summary>Widens the drop-down list of the combo to its widest item text.</summary>
        <Extension>
        Public Sub TrySetAutoDropDownWidth(ByVal cmb As ComboBox)
            TrySetAutoDropDownWidthAccurate(Of Object)(cmb, 0)
        End Sub

        <Extension>
        Public Sub TrySetAutoDropDownWidthAccurate(ByVal cmb As ComboBox, Optional ByVal extra As Integer = 0)
            TrySetAutoDropDownWidthAccurate(Of Object)(cmb, extra)
        End Sub

        ''' <summary>Widens the drop-down list of the combo to its widest item text, plus extra pixels.</summary>
        <Extension>
        Public Sub TrySetAutoDropDownWidthAccurate(Of T)(ByVal cmb As ComboBox, ByVal extra As Integer)
            If cmb Is Nothing OrElse cmb.Items.Count = 0 Then Return
            Dim widest As Integer = cmb.Width
            For Each item In cmb.Items
                Dim text = cmb.GetItemText(item)
                Dim w = TextRenderer.MeasureText(If(text, ""), cmb.Font).Width + SystemInformation.VerticalScrollBarWidth + extra
                If w > widest Then widest = w
            Next
            cmb.DropDownWidth = widest
        End Sub

        ''' <summary>Widens the drop-down lists of the grid column to its widest item text, plus extra pixels.</summary>
        <Extension>
        Public Sub TrySetAutoDropDownWidthAccurate(ByVal col As DataGridViewComboBoxColumn, Optional ByVal extra As Integer = 0)
            If col Is Nothing OrElse col.Items.Count = 0 Then Return
            Dim font = If(col.DataGridView IsNot Nothing, col.DataGridView.Font, Control.DefaultFont)
            Dim widest As Integer = col.Width
            For Each item In col.Items
                Dim w = TextRenderer.MeasureText(Convert.ToString(item), font).Width + SystemInformation.VerticalScrollBarWidth + extra
                If w > widest Then widest = w
            Next
            col.DropDownWidth = widest
        End Sub

        ''' <summary>The named field, converted to T, of each checked item of the list.</summary>
        <Extension>
        Public Function GetCheckedItemsValue(Of T)(ByVal clb As CheckedListBox, ByVal field As String) As List(Of T)
            Dim result As New List(Of T)
            For Each item In clb.CheckedItems
                Dim drv = TryCast(item, DataRowView)
                If drv IsNot Nothing Then
                    result.Add(ConvertOr(Of T)(drv(field), Nothing))
                Else
                    Dim prop = item.GetType().GetProperty(field)
                    result.Add(ConvertOr(Of T)(If(prop Is Nothing, item, prop.GetValue(item, Nothing)), Nothing))
                End If
            Next
            Return result
        End Function

        ''' <summary>Styles the control again from its CustomTemplate, and its children too when asked.</summary>
        <Extension>
        Public Sub ForceApplyCustomTemplate(ByVal gc As Gizmox.WebGUI.Forms.Control, ByVal includeChildren As Boolean)
            Dim c = TryCast(gc, Control)
            If includeChildren Then
                Web.Style.Styler.ForceApply(c)
            Else
                Web.Style.Styler.ForceApplyOne(c)
            End If
        End Sub

        ''' <summary>True when a cell click is not on a cell of a row (a header click or no cell).</summary>
        <Extension>
        Public Function SkipCellClick(ByVal dg As DataGridView, ByVal e As DataGridViewCellEventArgs) As Boolean
            Return e Is Nothing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= dg.Rows.Count
        End Function

        ''' <summary>The last row of the grid (the last one added, not the blank row for a new entry); Nothing when it has none.</summary>
        <Extension>
        Public Function LastRow(ByVal dg As DataGridView) As DataGridViewRow
            If dg Is Nothing Then Return Nothing
            Dim n = dg.Rows.Count - If(dg.AllowUserToAddRows AndAlso dg.Rows.Count > 0 AndAlso dg.Rows(dg.Rows.Count - 1).IsNewRow, 1, 0)
            If n = 0 Then Return Nothing
            Return dg.Rows(n - 1)
        End Function

        ''' <summary>Empties the grid: unbinds it and removes its rows.</summary>
        <Extension>
        Public Sub Clear(ByVal dg As DataGridView)
            If dg.DataSource IsNot Nothing Then dg.DataSource = Nothing
            dg.Rows.Clear()
        End Sub

        ''' <summary>Checks or unchecks the check-box column in every (visible, when asked) row.</summary>
        <Extension>
        Public Sub CheckUncheckAll(ByVal dg As DataGridView, ByVal column As DataGridViewColumn, ByVal checked As Boolean, ByVal onlyVisible As Boolean)
            If dg Is Nothing OrElse column Is Nothing Then Return
            dg.EndEdit()
            For Each row As DataGridViewRow In dg.Rows
                If row.IsNewRow Then Continue For
                If onlyVisible AndAlso Not row.Visible Then Continue For
                If row.Cells(column.Index).ReadOnly Then Continue For
                row.Cells(column.Index).Value = checked
            Next
            dg.RefreshEdit()
        End Sub

        ''' <summary>The tags, as T, of the rows whose check-box cell in the column is checked.</summary>
        Public Function GetSelectedTags(Of T)(ByVal rows As DataGridViewRowCollection, ByVal columnIndex As Integer, ByVal onlyVisible As Boolean) As List(Of T)
            Dim result As New List(Of T)
            For Each row As DataGridViewRow In rows
                If row.IsNewRow Then Continue For
                If onlyVisible AndAlso Not row.Visible Then Continue For
                If ConvertOr(row.Cells(columnIndex).Value, False) AndAlso row.Tag IsNot Nothing Then
                    result.Add(ConvertOr(Of T)(row.Tag, Nothing))
                End If
            Next
            Return result
        End Function

    End Module

End Namespace

Namespace InovarMais.Core.Web.Extensions.UI

    Public Module General

        ''' <summary>The address of the user's machine: the request's client address, or this machine's.</summary>
        Public Function GetCallerIP(ByVal request As System.Web.HttpRequest) As String
            Dim address As String = Nothing
            Try
                If request IsNot Nothing Then address = request.UserHostAddress
            Catch ex As System.Web.HttpException
                address = Nothing
            End Try
            If Not String.IsNullOrWhiteSpace(address) Then Return address
            Return LocalAddress()
        End Function

        ''' <summary>The address of the user's machine for a screen of the program.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function GetCallerIP(ByVal c As Gizmox.WebGUI.Forms.Control) As String
            Dim ctx = System.Web.HttpContext.Current
            Dim request As System.Web.HttpRequest = Nothing
            If ctx IsNot Nothing Then
                Try
                    request = ctx.Request
                Catch ex As System.Web.HttpException
                    request = Nothing
                End Try
            End If
            Return GetCallerIP(request)
        End Function

        Private Function LocalAddress() As String
            Try
                For Each ip In System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())
                    If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then Return ip.ToString()
                Next
            Catch ex As System.Net.Sockets.SocketException
            End Try
            Return "127.0.0.1"
        End Function

    End Module

End Namespace

Namespace InovarMais.Core.Web.UI

    ''' <summary>The user's machine, as the screens of the program see it.</summary>
    Public NotInheritable Class General

        Private Sub New()
        End Sub

        Public Shared Function GetCallerIP(ByVal c As Gizmox.WebGUI.Forms.Control) As String
            Return Global.InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(c)
        End Function

    End Class

End Namespace
