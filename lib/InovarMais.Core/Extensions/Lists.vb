Namespace InovarMais.Core.Extensions.Collections

    Public Module Lists

        ''' <summary>The distinct keys that the selector gives for the items, in first-seen order.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function Distinct(Of T, TKey)(ByVal items As IEnumerable(Of T), ByVal selector As Func(Of T, TKey)) As IEnumerable(Of TKey)
            If items Is Nothing Then Return New List(Of TKey)
            Return items.Select(selector).Distinct().ToList()
        End Function

        ''' <summary>Adds the item unless the list already holds it.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Sub AddWhenNotExists(Of T)(ByVal list As List(Of T), ByVal item As T)
            If Not list.Contains(item) Then list.Add(item)
        End Sub

    End Module

End Namespace
