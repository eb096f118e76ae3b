Imports System.Globalization

Namespace InovarMais.Core.Extensions

    ''' <summary>
    ''' Turns a value read from a data source into the type the caller asked for, or the fallback
    ''' when the value is missing (Nothing or DBNull) or cannot be converted.
    ''' </summary>
    Friend Module Conversion

        ''' <summary>
        ''' The tests run in order (missing, already T, enum, string, "1"/"0" boolean, IConvertible,
        ''' then a VB CType) and the first that applies gives the result.
        ''' </summary>
        Friend Function ConvertOr(Of T)(ByVal value As Object, ByVal fallback As T) As T
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return fallback
            If TypeOf value Is T Then Return DirectCast(value, T)
            Dim target As Type = GetType(T)
            Dim underlying As Type = Nullable.GetUnderlyingType(target)
            ' A Nullable(Of X) target converts as X, so "5" asked as Integer? gives 5.
            If underlying IsNot Nothing Then target = underlying
            Try
                If target.IsEnum Then
                    If TypeOf value Is String Then Return DirectCast([Enum].Parse(target, CStr(value), True), T)
                    ' Enum names match ignoring case; numbers go through Int64, so any integral
                    ' value maps, even one with no named member.
                    Return DirectCast([Enum].ToObject(target, Convert.ToInt64(value, CultureInfo.InvariantCulture)), T)
                End If
                If target Is GetType(String) Then Return DirectCast(CObj(Convert.ToString(value, CultureInfo.CurrentCulture)), T)
                If target Is GetType(Boolean) AndAlso TypeOf value Is String Then
                    Dim s = CStr(value).Trim()
                    ' Only a trimmed "1" or "0" is taken here; other strings such as "True" fall
                    ' through to ChangeType.
                    If s = "1" Then Return DirectCast(CObj(True), T)
                    If s = "0" Then Return DirectCast(CObj(False), T)
                End If
                If TypeOf value Is IConvertible AndAlso GetType(IConvertible).IsAssignableFrom(target) Then
                    ' Parsing follows the current culture, so "1,5" reads as 1.5 where the comma
                    ' is the decimal separator.
                    Return DirectCast(Convert.ChangeType(value, target, CultureInfo.CurrentCulture), T)
                End If
                Return CType(value, T)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                Return fallback
            End Try
        End Function

    End Module

End Namespace
