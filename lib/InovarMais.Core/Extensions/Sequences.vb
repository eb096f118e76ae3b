Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Collections

    Public Module Sequences

        ''' <summary>The items as one line of text, separated by ", " ("5, 6, 7"); empty for none.</summary>
        <Extension>
        Public Function ToCsv(Of T)(ByVal items As IEnumerable(Of T)) As String
            If items Is Nothing Then Return ""
            Return String.Join(", ", items.Select(Function(x) If(x Is Nothing, "", x.ToString())))
        End Function

        ''' <summary>True when the sequence is Nothing or holds no item.</summary>
        <Extension>
        Public Function IsNullOrEmpty(Of T)(ByVal items As IEnumerable(Of T)) As Boolean
            Return items Is Nothing OrElse Not items.Any()
        End Function

    End Module

End Namespace
