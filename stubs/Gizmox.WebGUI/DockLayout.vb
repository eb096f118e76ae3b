' Stand-in for the Gizmox.WebGUI web forms framework: the layout of the controls docked at the top and bottom of a panel
' or user control, where the browser's differs from Windows Forms'.

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' Lays out a panel or user control whose visible controls are all docked at the top or bottom as the browser does:
    ''' one under another from the top, in docking order (the last added first, as Windows Forms docks them), so that one
    ''' docked at the bottom comes next instead of going to the far bottom. Each gets its height (its preferred one when it
    ''' sizes itself), except that, in the room left to it above the controls that come after it,
    ''' - a panel that holds only controls docked at the top or bottom (a box around them) runs no further than that room;
    ''' - a label whose wrapped text needs more than its height spreads over that room, where the browser lets its text
    '''   run on.
    ''' A container with controls docked otherwise, or not docked, keeps the twin's own layout.
    ''' </summary>
    Friend NotInheritable Class DockLayout
        Inherits System.Windows.Forms.Layout.LayoutEngine

        Private ReadOnly mobjTwin As System.Windows.Forms.Layout.LayoutEngine

        ''' <summary>Over the twin's own layout engine, which lays out the other containers.</summary>
        Public Sub New(objTwin As System.Windows.Forms.Layout.LayoutEngine)
            mobjTwin = objTwin
        End Sub

        Public Overrides Sub InitLayout(child As Object, specified As System.Windows.Forms.BoundsSpecified)
            mobjTwin.InitLayout(child, specified)
        End Sub

        Public Overrides Function Layout(container As Object, layoutEventArgs As System.Windows.Forms.LayoutEventArgs) As Boolean
            ' The twin lays out first (its own inner parts too); where it differs, the docked controls then move.
            Dim blnParentLayout = mobjTwin.Layout(container, layoutEventArgs)
            Dim objContainer = DirectCast(container, System.Windows.Forms.Control)
            Dim objDocked = DockedTopOrBottom(objContainer)
            If objDocked Is Nothing Then Return blnParentLayout

            Dim objArea = objContainer.DisplayRectangle
            Dim intHeights = objDocked.Select(Function(objChild) If(objChild.AutoSize, objChild.GetPreferredSize(New System.Drawing.Size(objArea.Width, 0)).Height, objChild.Height)).ToArray()
            Dim intTop = objArea.Top
            For i = 0 To objDocked.Count - 1
                Dim objChild = objDocked(i)
                Dim intRoom = objArea.Bottom - intTop - intHeights.Skip(i + 1).Sum()
                If TypeOf objChild Is Panel AndAlso DockedTopOrBottom(objChild) IsNot Nothing AndAlso intHeights(i) > intRoom Then
                    intHeights(i) = Math.Max(0, intRoom)
                ElseIf TypeOf objChild Is Label AndAlso Not objChild.AutoSize AndAlso intRoom > intHeights(i) AndAlso TextHeight(objChild, objArea.Width) > intHeights(i) Then
                    intHeights(i) = intRoom
                End If
                objChild.SetBounds(objArea.Left, intTop, objArea.Width, intHeights(i))
                intTop += intHeights(i)
            Next
            Return blnParentLayout
        End Function

        ''' <summary>
        ''' The container's visible controls in docking order, when there are some and all are docked at the top or
        ''' bottom; Nothing otherwise.
        ''' </summary>
        Private Shared Function DockedTopOrBottom(objContainer As System.Windows.Forms.Control) As List(Of System.Windows.Forms.Control)
            Dim objDocked = objContainer.Controls.Cast(Of System.Windows.Forms.Control)().Where(AddressOf ControlHelper.IsShown).Reverse().ToList()
            If objDocked.Count = 0 OrElse objDocked.Any(Function(objChild) objChild.Dock <> System.Windows.Forms.DockStyle.Top AndAlso objChild.Dock <> System.Windows.Forms.DockStyle.Bottom) Then Return Nothing
            Return objDocked
        End Function

        ''' <summary>The height of the label's text wrapped at the width.</summary>
        Private Shared Function TextHeight(objLabel As System.Windows.Forms.Control, intWidth As Integer) As Integer
            Return System.Windows.Forms.TextRenderer.MeasureText(objLabel.Text, objLabel.Font, New System.Drawing.Size(intWidth, Integer.MaxValue), System.Windows.Forms.TextFormatFlags.WordBreak).Height
        End Function

    End Class

End Namespace
