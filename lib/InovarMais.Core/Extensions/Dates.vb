Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module Dates

        <Extension>
        Public Function To_ddmmyyyy_ZeroPadded(ByVal d As Date) As String
            Return d.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        End Function

        <Extension>
        Public Function To_ddmmyyyy_ZeroPadded(ByVal d As Date?, Optional ByVal semData As String = "") As String
            If Not d.HasValue Then Return semData
            Return To_ddmmyyyy_ZeroPadded(d.Value)
        End Function

        <Extension>
        Public Function To_ddmmyyyyhhmmss(ByVal d As Date) As String
            Return d.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>True when the date lies in [inicio, fim], both ends included.</summary>
        <Extension>
        Public Function IsBetween(ByVal d As Date, ByVal inicio As Date, ByVal fim As Date) As Boolean
            Return d >= inicio AndAlso d <= fim
        End Function

        ''' <summary>True when the value lies in [minimo, maximo], both ends included.</summary>
        <Extension>
        Public Function IsBetween(ByVal value As Integer, ByVal minimo As Integer, ByVal maximo As Integer) As Boolean
            Return value >= minimo AndAlso value <= maximo
        End Function

        ''' <summary>The date at the time of day written in hora ("HH:mm" or "HH:mm:ss").</summary>
        <Extension>
        Public Function AddTime(ByVal d As Date, ByVal hora As String) As Date
            Dim ts As TimeSpan
            If TimeSpan.TryParse(If(hora, "").Trim(), CultureInfo.InvariantCulture, ts) Then
                Return d.Date.Add(ts)
            End If
            Return d
        End Function

        ''' <summary>The Portuguese name of the day of the week ("Segunda-feira", ...).</summary>
        <Extension>
        Public Function WeekDayPortuguese(ByVal d As Date) As String
            Return New CultureInfo("pt-PT").DateTimeFormat.GetDayName(d.DayOfWeek)
        End Function

    End Module

End Namespace
