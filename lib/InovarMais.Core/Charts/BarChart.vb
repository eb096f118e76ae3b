Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO

Namespace InovarMais.Core.Charts

    ''' <summary>
    ''' A bar chart drawn into a PNG image: one group of bars per column legend, one bar (or, with
    ''' StackSeries, one stacked segment) per value series, with the series named in a legend.
    ''' </summary>
    Public Class BarChart

        ''' <summary>
        ''' One series; value i is drawn in column i, and a series with fewer values than there are
        ''' columns counts as 0 in the rest.
        ''' </summary>
        Private Class Series
            Public Name As String
            Public Values As List(Of Double)
            Public Color As Color
        End Class

        Private ReadOnly _Title As String
        Private ReadOnly _Width As Integer
        Private ReadOnly _Height As Integer
        Private ReadOnly _Series As New List(Of Series)
        ''' <summary>
        ''' Column labels; the chart has as many columns as the larger of this count and the longest
        ''' series, so columns past the last label are drawn without one.
        ''' </summary>
        Private _Columns As New List(Of String)
        ''' <summary>
        ''' The last drawing; Generate replaces it and ToByteArray saves it.
        ''' </summary>
        Private _Image As Bitmap

        Public Property StackSeries As Boolean

        ''' <summary>
        ''' Width and height below 100 pixels are raised to 100; a Nothing title means no title
        ''' line.
        ''' </summary>
        Public Sub New(ByVal title As String, ByVal width As Integer, ByVal height As Integer)
            _Title = If(title, "")
            _Width = Math.Max(100, width)
            _Height = Math.Max(100, height)
        End Sub

        Public Sub SetColumnLegends(ByVal legends As IEnumerable(Of String))
            _Columns = If(legends Is Nothing, New List(Of String), legends.ToList())
        End Sub

        Public Sub AddValueSeries(ByVal name As String, ByVal values As IEnumerable(Of Double), ByVal color As Color)
            _Series.Add(New Series With {.Name = name, .Values = If(values Is Nothing, New List(Of Double), values.ToList()), .Color = color})
        End Sub

        ''' <summary>Draws the chart.</summary>
        Public Sub Generate()
            ' Each call redraws from scratch into a new bitmap after disposing the old one, so
            ' series and legends changed since the last call are shown.
            If _Image IsNot Nothing Then _Image.Dispose()
            _Image = New Bitmap(_Width, _Height)
            Using g = Graphics.FromImage(_Image), font As New Font(FontFamily.GenericSansSerif, 8.0F), titleFont As New Font(FontFamily.GenericSansSerif, 10.0F, FontStyle.Bold)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.Clear(Color.White)
                Dim top As Single = 10
                If _Title <> "" Then
                    Dim size = g.MeasureString(_Title, titleFont)
                    g.DrawString(_Title, titleFont, Brushes.Black, (_Width - size.Width) / 2, top)
                    top += size.Height + 5
                End If
                ' A 20-pixel strip at the bottom is kept for the legend only when there are
                ' series.
                Dim legendHeight As Single = If(_Series.Count = 0, 0, 20)
                ' Plot area: 45 px on the left for the grid values, 10 px on the right, 40 px
                ' below for column labels plus the legend strip; e.g. a 300-pixel-high chart with
                ' series has bottom = 300 - 40 - 20 = 240.
                Dim left As Single = 45, right As Single = _Width - 10, bottom As Single = _Height - 40 - legendHeight
                Dim columns = Math.Max(_Columns.Count, If(_Series.Count = 0, 0, _Series.Max(Function(s) s.Values.Count)))
                Dim maxValue As Double = 0
                For c = 0 To columns - 1
                    Dim col = c
                    ' Stacked bars are scaled to the largest column sum of non-negative values,
                    ' side-by-side bars to the largest single value; e.g. values 3 and 4 in one
                    ' column give 7 stacked but 4 side by side.
                    If StackSeries Then
                        maxValue = Math.Max(maxValue, _Series.Sum(Function(s) If(col < s.Values.Count, Math.Max(0, s.Values(col)), 0)))
                    Else
                        maxValue = Math.Max(maxValue, _Series.Max(Function(s) If(col < s.Values.Count, s.Values(col), 0)))
                    End If
                Next
                ' When every value is zero or negative, the scale falls back to 1, which avoids
                ' dividing by zero below and gives grid values from 0 to 1.
                If maxValue <= 0 Then maxValue = 1
                ' Axes and five grid lines with their values.
                For i = 0 To 5
                    ' Grid line i sits i/5 of the way up the plot and is labelled maxValue * i /
                    ' 5; e.g. with maxValue 7 the labels are 0, 1.4, 2.8, 4.2, 5.6 and 7.
                    Dim y = bottom - CSng((bottom - top) * i / 5)
                    g.DrawLine(Pens.Gainsboro, left, y, right, y)
                    g.DrawString((maxValue * i / 5).ToString("0.##"), font, Brushes.Black, 2, y - 6)
                Next
                g.DrawLine(Pens.Black, left, top, left, bottom)
                g.DrawLine(Pens.Black, left, bottom, right, bottom)
                ' With no columns or no series, only the title, grid and axes are drawn, with no
                ' bars, labels or legend.
                If columns > 0 AndAlso _Series.Count > 0 Then
                    ' Each column gets an equal slot; bars fill its middle 70% with 15% free on
                    ' each side, shared by the series side by side or used whole by one stack;
                    ' e.g. a 400-pixel plot with 4 columns and 3 series gives slots of 100 and
                    ' bars about 23.3 wide.
                    Dim slot As Single = (right - left) / columns
                    Dim barCount = If(StackSeries, 1, _Series.Count)
                    Dim barWidth As Single = slot * 0.7F / barCount
                    For c = 0 To columns - 1
                        Dim x0 As Single = left + slot * c + slot * 0.15F
                        Dim stackBase As Single = bottom
                        For s = 0 To _Series.Count - 1
                            Dim serie = _Series(s)
                            Dim value = If(c < serie.Values.Count, serie.Values(c), 0)
                            ' Negative values are drawn with zero height, so they neither show nor
                            ' lower a stack.
                            Dim h = CSng((bottom - top) * Math.Max(0, value) / maxValue)
                            Using brush As New SolidBrush(serie.Color)
                                If StackSeries Then
                                    ' stackBase rises by each segment's height, so series stack in
                                    ' the order they were added, the first at the bottom.
                                    g.FillRectangle(brush, x0, stackBase - h, barWidth, h)
                                    stackBase -= h
                                Else
                                    g.FillRectangle(brush, x0 + barWidth * s, bottom - h, barWidth, h)
                                End If
                            End Using
                        Next
                        If c < _Columns.Count Then
                            Dim label = _Columns(c)
                            Dim size = g.MeasureString(label, font)
                            ' The label box spans the whole slot and 30 px below the axis; text
                            ' that does not fit is cut off with an ellipsis.
                            Dim rect As New RectangleF(left + slot * c, bottom + 2, slot, 30)
                            Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
                                g.DrawString(label, font, Brushes.Black, rect, sf)
                            End Using
                        End If
                    Next
                    ' Legend: a colour box and the name of each series.
                    Dim lx As Single = left
                    ' Legend entries run left to right on one row along the bottom edge, each
                    ' advancing by its 10 px box, a 3 px gap, the name's width and 10 px of space;
                    ' they never wrap, so entries that run past the width fall outside the image.
                    Dim ly As Single = _Height - legendHeight - 2
                    For Each serie In _Series
                        Using brush As New SolidBrush(serie.Color)
                            g.FillRectangle(brush, lx, ly + 3, 10, 10)
                        End Using
                        g.DrawString(serie.Name, font, Brushes.Black, lx + 13, ly + 1)
                        lx += 13 + g.MeasureString(serie.Name, font).Width + 10
                    Next
                End If
            End Using
        End Sub

        ''' <summary>The chart as the bytes of a PNG image (drawn first when Generate was not called).</summary>
        Public Function ToByteArray() As Byte()
            ' Draws on the first call only; later calls reuse the last drawing, so changes made
            ' after Generate appear only after Generate is called again.
            If _Image Is Nothing Then Generate()
            Using ms As New MemoryStream()
                _Image.Save(ms, ImageFormat.Png)
                Return ms.ToArray()
            End Using
        End Function

    End Class

End Namespace
