' Marks a form as having unsaved changes. Input controls under the containers passed in get change
' handlers, and a change appends a warning template to one chosen control and sets IsInEditMode.
' Clicking that control, when so configured, or setting IsInEditMode to False restores its
' original template. Call SetWarningControl first to capture that template, and call
' SetWarningsToEnableTo(True), because gEnabled starts False and painting is skipped until then.
' Disable removes the handlers that SearchHandlersToSetIfDirty adds, and it runs from
' SetControlsToHandlerWhenDirty, ClearControlsToHandlerWhenDirty and Dispose.
Imports Gizmox.WebGUI.Forms

Public Class WarningOnDirty
    Implements IDisposable

    ''' <summary>
    ''' Control whose CustomTemplate shows the warning; it is Nothing until SetWarningControl runs.
    ''' </summary>
    Private gCtrl As Control
    Private lblCtrl As LinkLabel
    Private gWStyle As String = "AlertGravar"
    ''' <summary>
    ''' Template of gCtrl captured in SetWarningControl. Restoring writes it back, and painting
    ''' appends gWStyle to it.
    ''' </summary>
    Private gWOriginalStyle As String = ""
    ''' <summary>
    ''' Input controls that have handlers attached, kept without duplicates. Disable walks this list
    ''' to detach them.
    ''' </summary>
    Private gWatchedCtrls As List(Of Control)
    Private gEnabled As Boolean
    Private gEnableControlWhenPainted As Boolean
    Private _IsInEditMode As Boolean
    Private _dirtyChangedExternalAction As Action
    ''' <summary>
    ''' Column indexes whose edits are ignored, keyed by grid Name, so grids sharing a name share
    ''' one list.
    ''' </summary>
    Private _dataGridColumnExclusions As Dictionary(Of String, List(Of Integer))
    ''' <summary>
    ''' Detaches the click handler from any previous warning control before taking the new one, so
    ''' only one control restores on click.
    ''' </summary>
    Public Sub SetWarningControl(ctrl As Control, Optional paintToOriginalColorOnClick As Boolean = True)
        CleanWarningControl()
        gCtrl = ctrl
        gWOriginalStyle = ctrl.CustomTemplate

        If paintToOriginalColorOnClick Then
            AddHandler ctrl.Click, AddressOf PaintWarningControlToOriginalColor
        End If
    End Sub

    Public Sub SetWarningCostumeTemplate(style As String)
        gWStyle = style
    End Sub

    ''' <summary>
    ''' Detaches handlers from the controls watched so far and starts a new list, replacing the
    ''' watched set rather than adding to it.
    ''' </summary>
    Public Sub SetControlsToHandlerWhenDirty(ParamArray ctrl() As Control)
        Disable()
        gWatchedCtrls = New List(Of Control)
        AddControlsToHandlerWhenDirty(ctrl)
    End Sub

    Public Sub AddControlsToHandlerWhenDirty(ParamArray ctrl() As Control)
        If gWatchedCtrls Is Nothing Then gWatchedCtrls = New List(Of Control)
        ' A control without children is checked itself. For a container, its descendants are
        ' walked recursively and checked, but the container is not.
        For Each c In ctrl
            If c IsNot Nothing AndAlso c.Controls IsNot Nothing Then
                If c.Controls.Count = 0 Then
                    SearchHandlersToSetIfDirty(c)
                Else
                    SearchHandlersToSetIfDirty(c.Controls)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Acts only on the control itself. If a container is passed, its children keep their handlers
    ''' and stay in the list.
    ''' </summary>
    Public Sub RemoveControlToHandlerWhenDirty(control As Control)
        If gWatchedCtrls IsNot Nothing Then
            Disable(control)
            gWatchedCtrls.Remove(control)
        End If
    End Sub

    Public Sub ClearControlsToHandlerWhenDirty()
        If gWatchedCtrls IsNot Nothing Then
            Disable()
            ' Each watched control gets DisposeChildren after its handlers are detached, and then
            ' the list starts empty.
            For Each c In gWatchedCtrls
                c.DisposeChildren()
            Next
            gWatchedCtrls = New List(Of Control)
        End If
    End Sub

    Public Sub SetWarningsToEnableTo(enabledValue As Boolean)
        gEnabled = enabledValue
    End Sub

    Public Sub SetOriginalWarningControlTemplate()
        PaintWarningControlToOriginalColor(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The setter does not store value directly. The paint methods set _IsInEditMode before
    ''' checking gCtrl or gEnabled, so the flag changes even when nothing is repainted.
    ''' </summary>
    Public Property IsInEditMode() As Boolean
        Set(value As Boolean)
            If value Then
                PaintWarningControl(Nothing, Nothing)
            Else
                PaintWarningControlToOriginalColor(Nothing, Nothing)
            End If
        End Set
        Get
            Return _IsInEditMode
        End Get
    End Property

    Public Sub SetExternalActionToDirtyChanged(action As Action)
        _dirtyChangedExternalAction = action
    End Sub

    Public Sub EnableButtonWhenPainted(enableIt As Boolean)
        gEnableControlWhenPainted = enableIt
    End Sub

    Public Sub SetDataGridColumnExclusions(dg As DataGridView, colIndexes As Integer())
        If _dataGridColumnExclusions Is Nothing Then _dataGridColumnExclusions = New Dictionary(Of String, List(Of Integer))
        _dataGridColumnExclusions(dg.Name) = colIndexes.ToList()
    End Sub

#Region "Auxiliar Functions"

    ''' <summary>
    ''' Appends gWStyle to the original template, e.g. 'Btn' becomes 'Btn AlertGravar'. Styles are
    ''' reapplied only when the template differs, so repeated keystrokes restyle once. The external
    ''' action still runs on every event that passes the first guard.
    ''' </summary>
    Private Sub PaintWarningControl(sender As Object, e As EventArgs)
        _IsInEditMode = True
        If gCtrl Is Nothing OrElse Not gEnabled Then Exit Sub
        Dim newStyle As String = String.Join(" ", gWOriginalStyle, gWStyle)
        If gCtrl.CustomTemplate <> newStyle Then
            gCtrl.CustomTemplate = newStyle
            InovarMais.Core.Web.Style.Styler.ForceApply(gCtrl)
        End If

        If _dirtyChangedExternalAction IsNot Nothing Then _dirtyChangedExternalAction()

        If gEnableControlWhenPainted Then gCtrl.Enabled = True
    End Sub

    ''' <summary>
    ''' Restores the template and runs the external action whatever gEnabled holds.
    ''' </summary>
    Private Sub PaintWarningControlToOriginalColor(sender As Object, e As EventArgs)
        _IsInEditMode = False
        If gCtrl Is Nothing Then Exit Sub

        gCtrl.CustomTemplate = gWOriginalStyle
        InovarMais.Core.Web.Style.Styler.ForceApply(gCtrl)

        If _dirtyChangedExternalAction IsNot Nothing Then _dirtyChangedExternalAction()
    End Sub

    ''' <summary>
    ''' Handles every child and descends into any child that has children, so nested panels are
    ''' covered at any depth.
    ''' </summary>
    Private Sub SearchHandlersToSetIfDirty(ctrl As Control.ControlCollection)
        For Each c As Control In ctrl
            SearchHandlersToSetIfDirty(c)
            If c.HasChildren Then SearchHandlersToSetIfDirty(c.Controls)
        Next
    End Sub

    ''' <summary>
    ''' Each type check is a separate If, so a control matching several types gets one handler per
    ''' match. Text boxes are watched through KeyPress, so only key presses mark them dirty.
    ''' </summary>
    Private Sub SearchHandlersToSetIfDirty(ct As Control)
        If TypeOf ct Is TextBox Then
            AddHandler DirectCast(ct, TextBox).KeyPress, AddressOf PaintWarningControl
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
        If TypeOf ct Is MaskedTextBox Then
            AddHandler DirectCast(ct, MaskedTextBox).KeyPress, AddressOf PaintWarningControl
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
        If TypeOf ct Is ComboBox Then
            AddHandler DirectCast(ct, ComboBox).SelectedValueChanged, AddressOf PaintWarningControl
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
        If TypeOf ct Is DateTimePicker Then
            AddHandler DirectCast(ct, DateTimePicker).ValueChanged, AddressOf PaintWarningControl
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
        If TypeOf ct Is CheckBox Then
            AddHandler DirectCast(ct, CheckBox).CheckedChanged, AddressOf PaintWarningControl
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
        If TypeOf ct Is RadioButton Then
            AddHandler DirectCast(ct, RadioButton).CheckedChanged, AddressOf PaintWarningControl
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
        If TypeOf ct Is DataGridView Then
            AddHandler DirectCast(ct, DataGridView).CellEndEdit, AddressOf DataGridEndEdit
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
        If TypeOf ct Is CheckedListBox Then
            AddHandler DirectCast(ct, CheckedListBox).ItemCheck, AddressOf PaintWarningControl
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
        If TypeOf ct Is NumericUpDown Then
            AddHandler DirectCast(ct, NumericUpDown).ValueChanged, AddressOf PaintWarningControl
            If Not gWatchedCtrls.Contains(ct) Then gWatchedCtrls.Add(ct)
        End If
    End Sub

    ''' <summary>
    ''' Edits in the excluded columns of a grid, looked up by the grid's Name, leave the state
    ''' unchanged.
    ''' </summary>
    Private Sub DataGridEndEdit(sender As Object, e As DataGridViewCellEventArgs)
        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        If _dataGridColumnExclusions IsNot Nothing AndAlso _
            _dataGridColumnExclusions.ContainsKey(dgv.Name) AndAlso
            _dataGridColumnExclusions(dgv.Name) IsNot Nothing AndAlso
            _dataGridColumnExclusions(dgv.Name).Contains(e.ColumnIndex) Then
            Exit Sub
        End If

        PaintWarningControl(sender, e)
    End Sub

    Private Sub Disable()
        If gWatchedCtrls IsNot Nothing Then
            For Each c In gWatchedCtrls
                Disable(c)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Must detach exactly the events that SearchHandlersToSetIfDirty attaches. A type added there
    ''' and not here keeps its handler after Disable.
    ''' </summary>
    Private Sub Disable(ct As Control)
        If TypeOf ct Is TextBox Then RemoveHandler DirectCast(ct, TextBox).KeyPress, AddressOf PaintWarningControl
        If TypeOf ct Is MaskedTextBox Then RemoveHandler DirectCast(ct, MaskedTextBox).KeyPress, AddressOf PaintWarningControl
        If TypeOf ct Is ComboBox Then RemoveHandler DirectCast(ct, ComboBox).SelectedValueChanged, AddressOf PaintWarningControl
        If TypeOf ct Is DateTimePicker Then RemoveHandler DirectCast(ct, DateTimePicker).ValueChanged, AddressOf PaintWarningControl
        If TypeOf ct Is CheckBox Then RemoveHandler DirectCast(ct, CheckBox).CheckedChanged, AddressOf PaintWarningControl
        If TypeOf ct Is RadioButton Then RemoveHandler DirectCast(ct, RadioButton).CheckedChanged, AddressOf PaintWarningControl
        If TypeOf ct Is DataGridView Then RemoveHandler DirectCast(ct, DataGridView).CellEndEdit, AddressOf DataGridEndEdit
        If TypeOf ct Is CheckedListBox Then RemoveHandler DirectCast(ct, CheckedListBox).ItemCheck, AddressOf PaintWarningControl
        If TypeOf ct Is NumericUpDown Then RemoveHandler DirectCast(ct, NumericUpDown).ValueChanged, AddressOf PaintWarningControl
    End Sub

    Private Sub Enable()
        For Each c In gWatchedCtrls
            If c.Controls.Count = 0 Then
                SearchHandlersToSetIfDirty(c)
            Else
                SearchHandlersToSetIfDirty(c.Controls)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removing the click handler does nothing if it was never added, as when SetWarningControl ran
    ''' with paintToOriginalColorOnClick False.
    ''' </summary>
    Private Sub CleanWarningControl()
        If gCtrl Is Nothing Then Exit Sub
        RemoveHandler gCtrl.Click, AddressOf PaintWarningControlToOriginalColor
        gCtrl = Nothing
    End Sub

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean
    ''' <summary>
    ''' disposedValue makes repeated calls do nothing. The handler and reference clean-up runs only
    ''' when called through Dispose().
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Disable()
                CleanWarningControl()
                gWatchedCtrls = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
