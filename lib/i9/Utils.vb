Namespace i9.Services.Helpers

    Public NotInheritable Class Utils

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The address of the application inside the URL: scheme, host, port and the path segments
        ''' before the first segment that is one of the markers (compared without case), ending in
        ''' "/". Without a marker the whole path, up to its last "/", is kept.
        ''' </summary>
        Public Shared Function GetBaseURL(ByVal url As String, ByVal markers As String()) As String
            Dim uri As New Uri(url)
            Dim baseUrl As String = uri.GetLeftPart(UriPartial.Authority)
            Dim segments = uri.AbsolutePath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim kept As New List(Of String)
            Dim found As Boolean = False
            For Each segment In segments
                If markers IsNot Nothing AndAlso markers.Any(Function(m) String.Equals(m, Uri.UnescapeDataString(segment), StringComparison.OrdinalIgnoreCase)) Then
                    found = True
                    Exit For
                End If
                kept.Add(segment)
            Next
            If Not found AndAlso kept.Count > 0 AndAlso Not uri.AbsolutePath.EndsWith("/") Then kept.RemoveAt(kept.Count - 1)
            Return baseUrl & "/" & String.Join("/", kept) & If(kept.Count > 0, "/", "")
        End Function

    End Class

End Namespace
