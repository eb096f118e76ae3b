Imports System.Drawing

Namespace InovarServices

    Partial Public Module Extensions

        ''' <summary>
        ''' The image held in the bytes, scaled (keeping its proportions) to the height given, as PNG;
        ''' the bytes themselves when they hold no image or the height is not positive.
        ''' </summary>
        Public Function TryResizeImageH(ByVal bytes As Byte(), ByVal height As Integer) As Byte()
            If bytes Is Nothing OrElse bytes.Length = 0 OrElse height <= 0 Then Return bytes
            Try
                Using ms As New IO.MemoryStream(bytes), img = Image.FromStream(ms)
                    Dim w = Math.Max(1, CInt(Math.Round(img.Width * height / CDbl(img.Height))))
                    Using bmp As New Bitmap(w, height)
                        Using g = Graphics.FromImage(bmp)
                            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            g.DrawImage(img, 0, 0, w, height)
                        End Using
                        Using outp As New IO.MemoryStream()
                            bmp.Save(outp, Imaging.ImageFormat.Png)
                            Return outp.ToArray()
                        End Using
                    End Using
                End Using
            Catch ex As ArgumentException
                Return bytes
            End Try
        End Function

    End Module

End Namespace
