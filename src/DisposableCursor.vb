Imports Gizmox.WebGUI.Forms

Public NotInheritable Class DisposableCursor
    Implements IDisposable

    Private _container As Control
    Public Sub New(ByRef container As Control, newCursor As Cursor)
        _container = container
        Me._container.Cursor = newCursor
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Resets to Cursors.Default, not the prior cursor; a second call fails on Nothing.
        Me._container.Cursor = Cursors.Default
        Me._container = Nothing
    End Sub

End Class
