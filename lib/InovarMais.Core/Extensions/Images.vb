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

        ''' <summary>The image held in the bytes, shrunk (keeping its proportions) so that neither side exceeds maxSize pixels.</summary>
        <Extension>
        Public Function TryResizeImage(ByVal bytes As Byte(), ByVal maxSize As Integer) As Image
            Return TryResizeImage(ToImage(bytes), maxSize)
        End Function

        ''' <summary>The image shrunk (keeping its proportions) so that neither side exceeds maxSize pixels; the image itself when it is smaller.</summary>
        <Extension>
        Public Function TryResizeImage(ByVal img As Image, ByVal maxSize As Integer) As Image
            If img Is Nothing OrElse maxSize <= 0 Then Return img
            If img.Width <= maxSize AndAlso img.Height <= maxSize Then Return img
            Dim ratio As Double = Math.Min(maxSize / img.Width, maxSize / img.Height)
            Dim w = Math.Max(1, CInt(img.Width * ratio)), h = Math.Max(1, CInt(img.Height * ratio))
            Dim result As New Bitmap(w, h)
            Using g = Graphics.FromImage(result)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(img, 0, 0, w, h)
            End Using
            Return result
        End Function

    End Module

End Namespace
