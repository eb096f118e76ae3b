Imports System.Drawing
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module Images

        ''' <summary>The image stored in the bytes; Nothing when there are none.</summary>
        <Extension>
        Public Function ToImage(ByVal bytes As Byte()) As Image
            If bytes Is Nothing OrElse bytes.Length = 0 Then Return Nothing
            Using ms As New MemoryStream(bytes)
                Using img = Image.FromStream(ms)
                    Return New Bitmap(img)
                End Using
            End Using
        End Function

    End Module

End Namespace
