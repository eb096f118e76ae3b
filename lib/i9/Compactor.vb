Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Namespace i9.Services.Reports.Compactor

    ''' <summary>Zip archives of exported documents.</summary>
    Public NotInheritable Class Zip

        Private Sub New()
        End Sub

        ''' <summary>A zip archive (its bytes) holding the stream given as one file with the extension given ("Documento1.doc").</summary>
        Public Shared Function CompressStreamsToByteArray(stream As Stream, extension As String) As Byte()
            Return CompressStreamsToByteArray(New Stream() {stream}, extension)
        End Function

        ''' <summary>A zip archive (its bytes) holding each stream given as a file with the extension given, numbered from 1 ("Documento1.doc", "Documento2.doc").</summary>
        Public Shared Function CompressStreamsToByteArray(streams As IEnumerable(Of Stream), extension As String) As Byte()
            Using ms As New MemoryStream()
                Using z As New ZipOutputStream(ms)
                    z.IsStreamOwner = False
                    Dim n = 0
                    For Each s In streams
                        n += 1
                        z.PutNextEntry(New ZipEntry("Documento" & n & extension) With {.DateTime = Date.Now})
                        If s.CanSeek Then s.Position = 0
                        s.CopyTo(z)
                        z.CloseEntry()
                    Next
                    z.Finish()
                End Using
                Return ms.ToArray()
            End Using
        End Function

    End Class

End Namespace
