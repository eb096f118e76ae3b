Imports System.IO
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module Streams

        ''' <summary>The whole content of the stream, read from its start in blocks of bufferSize.</summary>
        <Extension>
        Public Function ToByteArray(ByVal stream As Stream, Optional ByVal bufferSize As Integer = 8192) As Byte()
            If stream Is Nothing Then Return Nothing
            Dim ms = TryCast(stream, MemoryStream)
            ' A MemoryStream gives its whole content through ToArray, whatever its current
            ' position.
            If ms IsNot Nothing Then Return ms.ToArray()
            ' A seekable stream is rewound so reading starts at its beginning; a non-seekable one
            ' is read from wherever it stands.
            If stream.CanSeek Then stream.Position = 0
            Using result As New MemoryStream()
                ' The VB bound is size minus one, and a bufferSize of zero or less still gets a
                ' one-byte buffer.
                Dim buffer(Math.Max(bufferSize, 1) - 1) As Byte
                Dim read As Integer = stream.Read(buffer, 0, buffer.Length)
                ' Read returns 0 only at the end; a short block writes just the bytes read.
                While read > 0
                    result.Write(buffer, 0, read)
                    read = stream.Read(buffer, 0, buffer.Length)
                End While
                Return result.ToArray()
            End Using
        End Function

    End Module

End Namespace
