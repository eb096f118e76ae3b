Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

Namespace InovarMais.Core.Extensions

    Partial Public Module StringExtMore

        ''' <summary>The text without leading and trailing blanks; "" for Nothing.</summary>
        <Extension>
        Public Function SafeTrim(ByVal text As String) As String
            Return If(text, "").Trim()
        End Function

        ''' <summary>The part of the text from start, at most length characters; "" where the text is shorter.</summary>
        <Extension>
        Public Function SafeSubstring(ByVal text As String, ByVal start As Integer, ByVal length As Integer) As String
            If String.IsNullOrEmpty(text) OrElse start >= text.Length OrElse length <= 0 Then Return ""
            start = Math.Max(0, start)
            Return text.Substring(start, Math.Min(length, text.Length - start))
        End Function

        ''' <summary>The text with every one of the old texts replaced by the replacement.</summary>
        <Extension>
        Public Function ReplaceMany(ByVal text As String, ByVal replacement As String, ByVal ParamArray olds() As String) As String
            If text Is Nothing Then Return Nothing
            For Each old In olds
                If Not String.IsNullOrEmpty(old) Then text = text.Replace(old, If(replacement, ""))
            Next
            Return text
        End Function

        ''' <summary>"" when the text is a zero ("0", "0,00", blank); the text itself otherwise.</summary>
        <Extension>
        Public Function IfZeroReturnEmpty(ByVal text As String) As String
            If String.IsNullOrWhiteSpace(text) Then Return ""
            Dim value As Decimal
            If Decimal.TryParse(text.Trim(), NumberStyles.Any, CultureInfo.CurrentCulture, value) AndAlso value = 0D Then Return ""
            Return text
        End Function

        ''' <summary>"" for zero; the number as text otherwise.</summary>
        <Extension>
        Public Function IfZeroReturnEmpty(ByVal value As Integer) As String
            Return If(value = 0, "", value.ToString(CultureInfo.CurrentCulture))
        End Function

        ''' <summary>
        ''' The identity card (BI) number inside a citizen card (CC) number: the leading civil
        ''' number of a CC written as "12345678 9 ZZ0" (with or without spaces). Any other text is
        ''' given back trimmed.
        ''' </summary>
        <Extension>
        Public Function TryGetBIFromCC(ByVal text As String) As String
            If text Is Nothing Then Return Nothing
            Dim compact = Regex.Replace(text.Trim(), "[\s\-]", "")
            Dim m = Regex.Match(compact, "^(\d{7,8})(\d)([A-Za-z]{2}\d)$")
            If m.Success Then Return m.Groups(1).Value
            Return text.Trim()
        End Function

        ''' <summary>True when the text is a date (dd/MM/yyyy or the current culture's form).</summary>
        <Extension>
        Public Function EData(ByVal text As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(text) AndAlso StringExt.ToDate(text) <> Date.MinValue
        End Function

        ''' <summary>The date written in the text; Date.MinValue when it is no date.</summary>
        <Extension>
        Public Function CData(ByVal text As String) As Date
            Return StringExt.ToDate(text)
        End Function

        ''' <summary>The object that the JSON text describes, as T.</summary>
        <Extension>
        Public Function FromJson(Of T)(ByVal json As String) As T
            If String.IsNullOrWhiteSpace(json) Then Return Nothing
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of T)(json)
        End Function

        ''' <summary>The image held as Base64 text; Nothing when there is none.</summary>
        <Extension>
        Public Function ToImage(ByVal base64 As String) As System.Drawing.Image
            If String.IsNullOrWhiteSpace(base64) Then Return Nothing
            Return Images.ToImage(Convert.FromBase64String(base64))
        End Function

        ''' <summary>The image held as Base64 text, shrunk (keeping its proportions) so that neither side exceeds maxSize pixels.</summary>
        <Extension>
        Public Function TryResizeImage(ByVal base64 As String, ByVal maxSize As Integer) As System.Drawing.Image
            Return Images.TryResizeImage(ToImage(base64), maxSize)
        End Function

        ''' <summary>The school year starting in the year: 2024 gives "2024/2025".</summary>
        <Extension>
        Public Function ToStringAnoLectivo(ByVal ano As Integer) As String
            Return ano & "/" & (ano + 1)
        End Function

        ''' <summary>True when the value lies in [inicio, fim], both ends included.</summary>
        <Extension>
        Public Function Between(ByVal value As Integer, ByVal inicio As Integer, ByVal fim As Integer) As Boolean
            Return value >= inicio AndAlso value <= fim
        End Function

        ''' <summary>The number as the text of a Crystal formula field.</summary>
        <Extension>
        Public Function ToCrystal(ByVal value As Integer, Optional ByVal withQuotes As Boolean = False) As String
            Return UiExtensions.ToCrystal(value.ToString(CultureInfo.InvariantCulture), withQuotes)
        End Function

    End Module

End Namespace
