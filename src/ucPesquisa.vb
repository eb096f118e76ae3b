''' <summary>
''' Search box with a watermark hint: a button click or Enter in the text box passes the typed text
''' to OnSearch, and the clear button empties the text, searches with an empty string, then restores
''' the hint. WaterMarkTextBox puts the hint itself into Text, so SearchText yields an empty string
''' while the hint shows. Populate should run first to set the hint and callback; until then
''' searches do nothing.
''' </summary>
Public Class ucPesquisa
    Inherits InovarMais.Core.Web.UserControlBase

    Public Property OnSearch As Action(Of String)


    Public ReadOnly Property SearchText As String
        Get
            If Not txtPesquisa.IsShowingWaterMark Then
                Return txtPesquisa.Text
            End If
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' The hint doubles as the text box's tooltip.
    ''' </summary>
    Public Sub Populate(waterMarkText As String, onSearch As Action(Of String))
        txtPesquisa.Message = waterMarkText
        txtPesquisa.ShowMessage()
        Me.OnSearch = onSearch
        ToolTip1.SetToolTip(txtPesquisa, waterMarkText)
    End Sub

    Public Sub ClearSearchText()
        txtPesquisa.Text = ""
        txtPesquisa.ShowMessage()
    End Sub


    Private Sub RaiseSearchAction()
        If OnSearch IsNot Nothing Then
            OnSearch.Invoke(If(txtPesquisa.IsShowingWaterMark, "", txtPesquisa.Text))
        End If
    End Sub


    Private Sub btnPesquisa_Click(sender As Object, e As EventArgs) Handles btnPesquisa.Click
        RaiseSearchAction()
    End Sub

    Private Sub txtPesquisa_EnterKeyDown(objSender As Object, objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtPesquisa.EnterKeyDown
        RaiseSearchAction()
    End Sub

    Private Sub btnApagar_Click(sender As Object, e As EventArgs) Handles btnApagar.Click
        txtPesquisa.Text = ""
        RaiseSearchAction()
        ' The hint is restored only after the callback has run.
        txtPesquisa.ShowMessage()
    End Sub
End Class

''' <summary>
''' Text box that writes Message into Text in italic grey when empty, with showWaterMark marking
''' that state so the hint isn't taken as input; gaining focus clears it, and losing focus with
''' blank text brings it back.
''' </summary>
Friend Class WaterMarkTextBox
    Inherits Gizmox.WebGUI.Forms.TextBox

    ''' <summary>
    ''' Holds the last non-watermark colour seen and starts as the default Color value until a
    ''' ForeColor change records one; ClearWaterMark restores it.
    ''' </summary>
    Dim oldColor As Drawing.Color
    ''' <summary>
    ''' Starts True, so IsShowingWaterMark reports True until the box first gains focus or
    ''' ClearWaterMark runs, even if Text was set in code.
    ''' </summary>
    Dim showWaterMark As Boolean = True
    Sub New()
        MyBase.New()
        WatermarkForeColor = Drawing.ColorTranslator.FromHtml("#6e6d6d")
    End Sub

    Public Property WatermarkForeColor As Drawing.Color
    Public Property Message As String

    Public ReadOnly Property IsShowingWaterMark As Boolean
        Get
            Return showWaterMark
        End Get
    End Property


    Private Sub me_ForeColorChanged(sender As Object, e As EventArgs) Handles Me.ForeColorChanged
        ' The watermark colour is excluded so that DisplayWaterMark's own change isn't recorded as
        ' the user's colour.
        If Me.ForeColor <> oldColor AndAlso Me.ForeColor <> WatermarkForeColor Then
            'o utilizador alterou manualmente para outra cor
            oldColor = Me.ForeColor
        End If
    End Sub

    Private Sub me_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        If showWaterMark Then
            ClearWaterMark()
        End If
    End Sub

    Private Sub me_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ' Whitespace-only text counts as empty and is replaced by the hint.
        If Not showWaterMark AndAlso String.IsNullOrWhiteSpace(Text) Then
            DisplayWaterMark()
        End If
    End Sub

    Public Sub ShowMessage()
        If String.IsNullOrWhiteSpace(Text) Then
            DisplayWaterMark()
        End If
    End Sub

    Private Sub DisplayWaterMark()
        showWaterMark = True
        Text = Message
        Me.ForeColor = WatermarkForeColor
        SetFont(True)
    End Sub

    Private Sub SetFont(italic As Boolean)
        ' The font is rebuilt with the same family and size; only the style toggles.
        Me.Font = New Drawing.Font(Me.Font.FontFamily.Name, Me.Font.SizeInPoints, If(italic, Drawing.FontStyle.Italic, Drawing.FontStyle.Regular), Drawing.GraphicsUnit.Point, 0)
    End Sub

    Public Sub ClearWaterMark()
        showWaterMark = False
        Text = ""
        Me.ForeColor = oldColor
        SetFont(False)
        SelectAll()
    End Sub
End Class
