Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Collections

    Public Module Dictionaries

        ''' <summary>The value under the key, or the fallback when the key is absent.</summary>
        <Extension>
        Public Function [Try](Of TKey, TValue)(ByVal dic As IDictionary(Of TKey, TValue), ByVal key As TKey, Optional ByVal fallback As TValue = Nothing) As TValue
            Dim value As TValue
            If dic IsNot Nothing AndAlso key IsNot Nothing AndAlso dic.TryGetValue(key, value) Then Return value
            Return fallback
        End Function

        ''' <summary>The value under the key, as the fallback's type; the fallback when the key is absent.</summary>
        <Extension>
        Public Function [Try](Of TKey, TValue)(ByVal dic As IEnumerable, ByVal key As TKey, ByVal fallback As TValue) As TValue
            Dim d = TryCast(dic, IDictionary)
            If d Is Nothing OrElse key Is Nothing OrElse Not d.Contains(key) Then Return fallback
            Return ConvertOr(d(key), fallback)
        End Function

        ''' <summary>A table with columns Key and Value, one row per entry.</summary>
        <Extension>
        Public Function ToDataTable(Of TKey, TValue)(ByVal dic As IDictionary(Of TKey, TValue)) As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("Key", ColumnType(GetType(TKey)))
            dt.Columns.Add("Value", ColumnType(GetType(TValue)))
            If dic IsNot Nothing Then
                For Each kv In dic
                    dt.Rows.Add(If(CObj(kv.Key), DBNull.Value), If(CObj(kv.Value), DBNull.Value))
                Next
            End If
            Return dt
        End Function

        Friend Function ColumnType(ByVal t As Type) As Type
            Dim u = Nullable.GetUnderlyingType(t)
            Return If(u, t)
        End Function

    End Module

End Namespace
