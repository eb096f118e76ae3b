' Wraps an existing text box in a user control whose side panel opens a modal popup form for
' editing its text. CreateWrapper takes the text box out of its parent, copies its size, position,
' anchor and dock onto a new wrapper, hands it over through Populate, and inserts the wrapper at
' the text box's old index. Clicking the panel copies the text and the enabled, read-only and
' multiline flags into a popup text box that is created once per wrapper and reused. On close the
' text is copied back, and the callback runs only if it changed.
Imports Gizmox.WebGUI.Forms
Imports InovarAlunos.EmbeddedResources


Public Class TextBoxWithPopup

    ''' <summary>
    ''' Invoked after the popup closes, and only when the popup changed the text.
    ''' </summary>
    Property OnTextChangedAction As System.Action


    Public ReadOnly Property PopupTextBoxControl As TextBox

        Get
            Return _popupTextBoxControl
        End Get

    End Property


    Public ReadOnly Property TextBoxControl As TextBox

        Get
            Return _textBoxControl
        End Get

    End Property

    Private _popupTextBoxControl As TextBox
    Private _textBoxControl As TextBox
    Private _Title As String = ""


    Public Property Title As String

        Get
            Return _Title
        End Get
        Set(value As String)
            Me._Title = value
        End Set
    End Property


    ''' <summary>
    ''' Clears whatever the panel already holds, so a second Populate swaps the old text box out;
    ''' zero margin and fill dock make the new one cover the whole panel.
    ''' </summary>
    Private Sub SetTextbox(txt As TextBox)

        If pnlTxt.Controls.Count > 0 Then
            pnlTxt.Controls.Clear()
        End If
        txt.Margin = New Gizmox.WebGUI.Forms.Padding(0)
        txt.Dock = DockStyle.Fill
        pnlTxt.Controls.Add(txt)

    End Sub


    Public Sub Populate(txt As TextBox, ontextChanged As System.Action)

        _textBoxControl = txt

        Me.OnTextChangedAction = ontextChanged


        SetTextbox(txt)

        ' Created only on the first Populate, so later calls keep the same popup text box.
        If _popupTextBoxControl Is Nothing Then

            _popupTextBoxControl = New TextBox

            _popupTextBoxControl.Dock = DockStyle.Fill
            _popupTextBoxControl.ScrollBars = ScrollBars.Vertical

        End If


    End Sub

    Private Sub pnlShowPopup_Click(sender As Object, e As EventArgs) Handles pnlShowPopup.Click


        ShowPopup(Me.TextBoxControl)


    End Sub


    Private Sub OnFormClosed(sender As Object, e As FormClosedEventArgs)

        Dim f As Form = DirectCast(sender, Form)
        RemoveHandler f.FormClosed, AddressOf OnFormClosed
        ' The popup text box is reused, so it must leave the form before the form is disposed.
        f.Controls.Remove(_popupTextBoxControl)

        ' Must be compared before the copy-back, because afterwards both texts are always equal.
        Dim Changed As Boolean = _textBoxControl.Text <> _popupTextBoxControl.Text

        _textBoxControl.Text = _popupTextBoxControl.Text

        If Changed AndAlso OnTextChangedAction IsNot Nothing Then
            OnTextChangedAction.Invoke()
        End If

        f.Dispose()

    End Sub

    Private Sub ShowPopup(txt As TextBox)

        Dim FormWidth As Integer = 550

        Dim TitleWidth As Integer = System.Windows.Forms.TextRenderer.MeasureText(Title, System.Windows.Forms.Control.DefaultFont).Width

        Dim TitleTmp As String = Title

        ' Positive only when the measured title is wider than the form minus 20 pixels.
        Dim LimitWidth As Integer = TitleWidth - (FormWidth - 20)

        If LimitWidth > 0 Then

            Dim TitleLength As Integer = TitleTmp.Length

            ' Example: a 60-character title measured at 636 pixels gives LimitWidth 106, average
            ' 10.6, so 10 characters are removed and the first 50 are kept before the ellipsis.
            Dim CharWidthAverage = TitleWidth / TitleLength

            Dim NumbersOfCharToRemove As Double = LimitWidth / CharWidthAverage

            TitleTmp = TitleTmp.Substring(0, (TitleLength - NumbersOfCharToRemove)) & "..."

        End If

        Dim f As New MyForm

            f.Text = TitleTmp
            f.CustomTemplate = "PopUpMove"
            f.Width = FormWidth
            f.Height = 350

            ' Copied on every opening so the popup reflects the text box's current state.
            _popupTextBoxControl.Enabled = txt.Enabled
            _popupTextBoxControl.ReadOnly = txt.ReadOnly
            _popupTextBoxControl.Multiline = txt.Multiline
            _popupTextBoxControl.Text = txt.Text

            f.Controls.Add(_popupTextBoxControl)

            ' The handler is attached to a new form on every opening, and the form is disposed
            ' when it closes.
            AddHandler f.FormClosed, AddressOf OnFormClosed

            f.ShowDialog()


    End Sub


    Private Sub TextBoxWithPopup_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.pnlShowPopup.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.ArrowSimpleComplete)
        Me.pnlShowPopup.BackgroundImageLayout = ImageLayout.Center
        Me.pnlShowPopup.Cursor = Cursors.Hand

        ' Covers a designer-placed wrapper that was never populated: it gets a new multiline text
        ' box and keeps the current callback.
        If Me.TextBoxControl Is Nothing Then
            Me.Populate(New TextBox With {.Multiline = True}, Me.OnTextChangedAction)
        End If

    End Sub


  Public Shared Sub CreateWrapper(txt As TextBox, onTextChanged As System.Action)

    CreateWrapper(txt, onTextChanged, "")

  End Sub


    Public Shared Sub CreateWrapper(txt As TextBox, onTextChanged As System.Action, title As String)

        Dim parent = txt.Parent

        ' Does nothing when the text box has no parent or already sits directly in a wrapper.
        If parent Is Nothing OrElse TypeOf parent Is TextBoxWithPopup Then Return

        'O wrapper já foi criado.
        If parent IsNot Nothing AndAlso TypeOf parent Is Panel AndAlso TypeOf parent.Parent Is TextBoxWithPopup Then Return


        'Retira o textbox do parent.
        Dim Index As Integer = parent.Controls.IndexOf(txt)
        ' The index is read before removal so the wrapper takes the same place in the parent's
        ' control order.
        parent.Controls.Remove(txt)

        'Cria o user control que servirá de wrapper.
        Dim New_UserControl As New TextBoxWithPopup()
        New_UserControl.Size = txt.Size
        New_UserControl.Location = txt.Location
        New_UserControl.Anchor = txt.Anchor
        New_UserControl.Dock = txt.Dock
        ' The text box's margin becomes the wrapper's inner padding.
        New_UserControl.Padding = txt.Margin
        New_UserControl.Populate(txt, onTextChanged)
        ' Only read when the popup opens, so setting it after Populate is enough.
        New_UserControl.Title = title

        'Coloca-o no mesmo parent.
        parent.Controls.Insert(Index, New_UserControl)

    End Sub


End Class
