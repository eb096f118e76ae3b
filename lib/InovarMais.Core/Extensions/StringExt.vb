Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module StringExt

        ''' <summary>String.Format with the string as the format.</summary>
        <Extension>
        Public Function FormatWith(ByVal format As String, ByVal ParamArray args() As Object) As String
            Return String.Format(format, args)
        End Function

        <Extension>
        Public Function NullOrEmpty(ByVal value As String) As Boolean
            Return String.IsNullOrEmpty(value)
        End Function

        ''' <summary>A date written as dd/MM/yyyy (optionally with time); Date.MinValue when it is no date.</summary>
        <Extension>
        Public Function ToDate(ByVal text As String) As Date
            Dim result As Date
            ' The exact formats are tried first with the invariant culture, day before month, so
            ' "03/04/2024" is 3 April, not 4 March.
            Dim formats = {"dd/MM/yyyy", "d/M/yyyy", "dd-MM-yyyy", "d-M-yyyy", "dd/MM/yyyy HH:mm", "dd/MM/yyyy HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"}
            ' Nothing is read as "", which fails both parses and ends at Date.MinValue.
            If Date.TryParseExact(If(text, "").Trim(), formats, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
            ' The fallback uses the pt-PT culture's general parsing, which accepts other forms
            ' that culture recognises.
            If Date.TryParse(If(text, "").Trim(), New CultureInfo("pt-PT"), DateTimeStyles.None, result) Then Return result
            ' Date.MinValue is the "no date" value that EData and other callers compare against.
            Return Date.MinValue
        End Function

    End Module

End Namespace
