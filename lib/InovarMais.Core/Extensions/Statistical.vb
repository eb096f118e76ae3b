Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Statistical

    ''' <summary>Measures of the centre of a set of values.</summary>
    Public Module Average

        ''' <summary>The arithmetic mean; 0 for no values.</summary>
        <Extension>
        Public Function Mean(ByVal values As IEnumerable(Of Double)) As Double
            If values Is Nothing OrElse Not values.Any() Then Return 0
            Return values.Average()
        End Function

        ''' <summary>The middle value (the mean of the two middle ones for an even count); 0 for no values.</summary>
        <Extension>
        Public Function Median(ByVal values As IEnumerable(Of Double)) As Double
            Return Quartiles.Percentile(values, 0.5)
        End Function

        ''' <summary>The values that occur most often, in ascending order; none for no values.</summary>
        <Extension>
        Public Function Modes(ByVal values As IEnumerable(Of Double)) As IEnumerable(Of Double)
            If values Is Nothing OrElse Not values.Any() Then Return New List(Of Double)
            Dim groups = values.GroupBy(Function(v) v).ToList()
            Dim top = groups.Max(Function(g) g.Count())
            Return groups.Where(Function(g) g.Count() = top).Select(Function(g) g.Key).OrderBy(Function(v) v).ToList()
        End Function

    End Module

    ''' <summary>Measures of how far the values lie apart.</summary>
    Public Module Spread

        ''' <summary>The sample standard deviation (divided by n - 1); 0 for fewer than two values.</summary>
        <Extension>
        Public Function StandardDeviation(ByVal values As IEnumerable(Of Double)) As Double
            If values Is Nothing Then Return 0
            Dim list = values.ToList()
            If list.Count < 2 Then Return 0
            Dim m = list.Average()
            Return Math.Sqrt(list.Sum(Function(v) (v - m) * (v - m)) / (list.Count - 1))
        End Function

    End Module

    ''' <summary>Quartiles, by linear interpolation between the sorted values (as Excel's QUARTILE.INC).</summary>
    Public Module Quartiles

        <Extension>
        Public Function LowerQuartile(ByVal values As IEnumerable(Of Double)) As Double
            Return Percentile(values, 0.25)
        End Function

        <Extension>
        Public Function UpperQuartile(ByVal values As IEnumerable(Of Double)) As Double
            Return Percentile(values, 0.75)
        End Function

        Friend Function Percentile(ByVal values As IEnumerable(Of Double), ByVal p As Double) As Double
            If values Is Nothing Then Return 0
            Dim sorted = values.OrderBy(Function(v) v).ToList()
            If sorted.Count = 0 Then Return 0
            Dim pos As Double = (sorted.Count - 1) * p
            Dim lo As Integer = CInt(Math.Floor(pos))
            Dim hi As Integer = Math.Min(lo + 1, sorted.Count - 1)
            Return sorted(lo) + (sorted(hi) - sorted(lo)) * (pos - lo)
        End Function

    End Module

End Namespace
