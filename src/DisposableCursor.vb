Imports Gizmox.WebGUI.Forms

''' <summary>
''' Scopes a cursor change, for example in a Using block: construction swaps the new cursor in, and
''' Dispose restores the old one.
''' </summary>
Public NotInheritable Class DisposableCursor
    Implements IDisposable

    Private _container As Control
    Private _previousCursor As Cursor
    Public Sub New(ByRef container As Control, newCursor As Cursor)
        _container = container
        ' Must be read before the next line overwrites it.
        _previousCursor = container.Cursor
        Me._container.Cursor = newCursor
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Restores the prior cursor; a second call fails on Nothing.
        Me._container.Cursor = _previousCursor
        Me._container = Nothing
    End Sub

End Class
