Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Collections

    Public Module Counts

        ''' <summary>How many of the items the predicate accepts.</summary>
        <Extension>
        Public Function CountW(Of T)(ByVal items As IEnumerable(Of T), ByVal predicate As Func(Of T, Boolean)) As Integer
            ' A Nothing collection counts as zero instead of throwing; the predicate is passed to
            ' Count unchanged.
            If items Is Nothing Then Return 0
            Return items.Count(predicate)
        End Function

    End Module

End Namespace
