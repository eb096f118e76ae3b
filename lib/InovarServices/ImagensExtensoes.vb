Imports System.Runtime.CompilerServices

Namespace InovarServices

    Public Module ImagensExtensoes

        ''' <summary>The image given; a white 1x1 PNG in place of a missing (Nothing or empty) one, so a report shows a blank photo.</summary>
        <Extension>
        Public Function ToWhiteImageIfEmpty(imagem As Byte()) As Byte()
            If imagem IsNot Nothing AndAlso imagem.Length > 0 Then Return imagem
            Using bmp As New System.Drawing.Bitmap(1, 1)
                bmp.SetPixel(0, 0, System.Drawing.Color.White)
                Using ms As New IO.MemoryStream()
                    bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    Return ms.ToArray()
                End Using
            End Using
        End Function

    End Module

End Namespace
