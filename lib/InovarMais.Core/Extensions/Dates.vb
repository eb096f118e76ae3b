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

        ''' <summary>The date written yyyy-MM-dd.</summary>
        <Extension>
        Public Function To_yyyymmdd_ZeroPadded(ByVal d As Date) As String
            Return d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End Function

        <Extension>
        Public Function To_yyyymmdd_ZeroPadded(ByVal d As Date?, Optional ByVal semData As String = "") As String
            If Not d.HasValue Then Return semData
            Return To_yyyymmdd_ZeroPadded(d.Value)
        End Function

        ''' <summary>The date written out in Portuguese: "15 de dezembro de 2026".</summary>
        <Extension>
        Public Function ToLongStringPortuguese(ByVal d As Date) As String
            Dim pt As New CultureInfo("pt-PT")
            Return d.Day & " de " & pt.DateTimeFormat.GetMonthName(d.Month).ToLower(pt) & " de " & d.Year
        End Function

        ''' <summary>The day of the date (no time), as a query takes it.</summary>
        <Extension>
        Public Function ToSqlDate(ByVal d As Date) As Date
            Return d.Date
        End Function

        ''' <summary>The first date after the given one (the same day counting when inclusive) that falls on the week day.</summary>
        Public Function GetNext(ByVal d As Date, ByVal day As DayOfWeek, Optional ByVal inclusive As Boolean = False) As Date
            Dim diff As Integer = (CInt(day) - CInt(d.DayOfWeek) + 7) Mod 7
            If diff = 0 AndAlso Not inclusive Then diff = 7
            Return d.Date.AddDays(diff)
        End Function

        ''' <summary>The days of the week (Monday to Sunday, or Monday to Friday when soDiasUteis) that holds the date.</summary>
        Public Function GetWeekDates(ByVal d As Date, Optional ByVal soDiasUteis As Boolean = False) As List(Of Date)
            Dim monday As Date = d.Date.AddDays(-((CInt(d.DayOfWeek) + 6) Mod 7))
            Return Enumerable.Range(0, If(soDiasUteis, 5, 7)).Select(Function(i) monday.AddDays(i)).ToList()
        End Function

    End Module

End Namespace
