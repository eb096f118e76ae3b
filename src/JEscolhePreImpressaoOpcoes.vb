' Builds a dialog from a list of user control types, stacking one instance of each vertically
' inside pnlContent and growing the form by each control's height. On save, every control that
' implements ImPrePrintable is checked for bad data. If there is none, each such control writes
' into one shared PrePrintDTO. The form then closes and hands that DTO to Printed.
Imports Gizmox.WebGUI.Forms

Public Class JEscolhePreImpressaoOpcoes

    Public Printed As Action(Of PrePrintDTO)

    Public Sub New(options As IEnumerable(Of Tuple(Of Type, Object())))
        InitializeComponent()

        ' Running top edge for the next control; heights 50 and 30 place controls at 0 and 50,
        ' ending at 80.
        Dim posY = 0

        For Each tuple In options

            ' Item1 needs a parameterless constructor and must derive from UserControl, or this
            ' line throws.
            Dim userControl = DirectCast(Activator.CreateInstance(tuple.Item1), UserControl)

            Me.pnlContent.Controls.Add(userControl)

            DirectCast(userControl, UserControl).Margin = New Padding(10, 0, 0, 0)

            DirectCast(userControl, UserControl).Location = New Point(10, posY)

            If (GetType(ImPrePrintable).IsAssignableFrom(userControl.[GetType]())) Then
                ' Only ImPrePrintable controls receive Item2; the others are shown but are never
                ' validated or printed.
                DirectCast(userControl, ImPrePrintable).OpcionalMethod(tuple.Item2)
            End If

            Me.Height = Me.Height + DirectCast(userControl, UserControl).Height

            posY += DirectCast(userControl, UserControl).Height
        Next

        ' Widens the form by 20 once the stacked controls plus the button panel reach the maximum
        ' height.
        If posY + Me.pnlButtom.Height >= Me.MaximumSize.Height Then
            Me.Width += 20
        End If
    End Sub

    Private Sub JEscolhePreImpressaoOpcoes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        MyBase.Dispose()
    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim printables As List(Of ImPrePrintable) = Me.GetImPrePrintable()

        ' Each control's messages are flattened and joined by line breaks; any message at all
        ' blocks printing and keeps the form open.
        Dim something = String.Join(vbCrLf, printables.SelectMany(Function(x) x.BadDataOn()))

        If something <> "" Then
            MyMsg.W(something)
        Else
            Dim dto As New PrePrintDTO
            ' Controls fill the same DTO in panel order, so a later control can overwrite what an
            ' earlier one set.
            For Each printable In printables
                printable.Print(dto)
            Next

            ' Detached so that Close does not also trigger the closing handler's Dispose before
            ' the explicit Dispose below.
            RemoveHandler Me.FormClosing, AddressOf JEscolhePreImpressaoOpcoes_FormClosing

            Me.Close()

            Me.Dispose()

            If (Me.Printed IsNot Nothing) Then
                Me.Printed(dto)
            End If
        End If
    End Sub

    Private Function GetImPrePrintable() As List(Of ImPrePrintable)
        Dim printables As New List(Of ImPrePrintable)()

        For Each userControl As Control In Me.pnlContent.Controls
            If (GetType(ImPrePrintable).IsAssignableFrom(userControl.[GetType]())) Then
                printables.Add(DirectCast(userControl, ImPrePrintable))
            End If
        Next

        Return printables
    End Function

End Class
