' Places a select-all checkbox over a grid's column header and, when it is toggled, checks or
' unchecks that column in every row through the grid's CheckUncheckAll, then reports the new
' state. AddToGrid removes the control already found in the grid's parent before adding a new
' sibling, so repeated calls replace it. Populate positions the box either centred from the grid's
' origin or, by column, through GetLocation, which sums the widths of the preceding columns.
Imports Gizmox.WebGUI.Forms

Public Class DataGridViewCheckAll

    Private _dg As DataGridView
    Private _colSelect As DataGridViewColumn
    Private _onCheckedChanged As Action(Of Boolean)

    ''' <summary>
    ''' This short overload passes no vertical or horizontal offset.
    ''' </summary>
    Sub Populate(dg As DataGridView, colSelect As DataGridViewColumn, Optional ByVal checked As Boolean = False, Optional onCheckedChanged As Action(Of Boolean) = Nothing, Optional ByVal locationByColumnSelect As Boolean = False)
        Populate(dg, colSelect, checked, onCheckedChanged, locationByColumnSelect, 0)
    End Sub

    Sub Populate(dg As DataGridView, colSelect As DataGridViewColumn, checked As Boolean, onCheckedChanged As Action(Of Boolean), locationByColumnSelect As Boolean, offSetY As Double, Optional offSetX As Double = 0)
        _dg = dg
        _colSelect = colSelect
        _onCheckedChanged = onCheckedChanged
        ' The handler is detached while setting Checked so the initial state doesn't run
        ' CheckUncheckAll or the callback; removing a handler that isn't attached is harmless.
        RemoveHandler chkAll.CheckedChanged, AddressOf chkAll_CheckedChanged
        chkAll.Checked = checked
        AddHandler chkAll.CheckedChanged, AddressOf chkAll_CheckedChanged
        ' Centres the box within the select column's width from the grid's left edge, e.g. grid at
        ' X 10, column width 40 and box width 20 give X 20; Y centres it in the header height.
        Dim X As Double = (dg.Location.X + (colSelect.Width - Me.Width) / 2)
        Dim Y As Double = dg.Location.Y + (dg.ColumnHeadersHeight - Me.Height) / 2

        ' By column, GetLocation counts X from the grid's left edge at 0 and adds the offsets once.
        Me.Location = If(locationByColumnSelect, GetLocation(0, Y, offSetY, offSetX), New Drawing.Point(X, Y))
    End Sub

    Private Function GetLocation(x As Double, y As Double, offSetY As Double, offSetX As Double) As Drawing.Point
        ' A missing or unattached column (Index below 0) returns the given point with no offsets
        ' applied.
        If _colSelect Is Nothing OrElse _colSelect.Index < 0 Then
            Return New Drawing.Point(x, y)
        End If

        Dim isFirstColumn As Boolean = _colSelect.Index = 0
        ' For a later column, x restarts at 0 and becomes the sum of the preceding column widths;
        ' the first column keeps the x passed in.
        If Not isFirstColumn Then
            x = 0
            For i = 0 To _colSelect.Index - 1 'coluna anterior (ou anteriores) à de selecção
                x += _dg.Columns(i).Width
            Next
        End If

        Dim diff As Integer = _colSelect.Width - Me.Width
        If String.IsNullOrWhiteSpace(_colSelect.HeaderText) Then
            x += (diff / 2)
        Else
            x += (diff + (_colSelect.HeaderText.Length * 6)) / 2
        End If
        ' A fixed 4-pixel nudge plus the caller's vertical offset.
        y += 4 + offSetY

        ' Only the first column with a positive offset drops an extra half header height.
        If isFirstColumn AndAlso offSetY > 0 Then
            y += _dg.ColumnHeadersHeight / 2
        End If

        x += offSetX

        ' The Double coordinates are converted to Integer when the Point is built.
        Return New Drawing.Point(x, y)
    End Function

    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs)
        ' Toggling before Populate has set the grid and column does nothing.
        If _dg IsNot Nothing AndAlso _colSelect IsNot Nothing Then
            _dg.CheckUncheckAll(_colSelect, chkAll.Checked, True)
            If _onCheckedChanged IsNot Nothing Then
                _onCheckedChanged.Invoke(chkAll.Checked)
            End If
        End If
    End Sub

    Public Shared Sub AddToGrid(dg As DataGridView, colSelect As DataGridViewColumn, oncheckedChanged As Action(Of Boolean), Optional ByVal checked As Boolean = False)
        TryRemoveFromGrid(dg)

        Dim dgCheck As New DataGridViewCheckAll()
        dgCheck.Name = Guid.NewGuid.ToString("N") 'para permitir remover
        dgCheck.Populate(dg, colSelect, checked, oncheckedChanged)
        ' The grid must already have a parent; the box is added as a sibling and brought to front
        ' so it draws over the header.
        dg.Parent.Controls.Add(dgCheck)
        dgCheck.BringToFront()
    End Sub

    Public Shared Sub TryRemoveFromGrid(dg As DataGridView)
        Dim current As DataGridViewCheckAll = TryGetControlFromDataGrid(dg)
        If current IsNot Nothing Then
            dg.Parent.Controls.Remove(current)
            ' Disposed after removal so the replaced instance doesn't linger.
            CType(current, ComponentBase).Dispose()
        End If
    End Sub


    Private Shared Function TryGetControlFromDataGrid(dg As DataGridView) As DataGridViewCheckAll
        If dg Is Nothing OrElse dg.Parent Is Nothing Then
            Return Nothing
        End If

        ' Matches the exact type only, so subclasses aren't found, and returns the first match.
        For Each cnt As Gizmox.WebGUI.Forms.Control In dg.Parent.Controls
            If cnt.GetType = GetType(DataGridViewCheckAll) Then
                Return cnt
            End If
        Next

        Return Nothing
    End Function
End Class
