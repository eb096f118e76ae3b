Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Partial Public Module UiExtensions

        ''' <summary>
        ''' Text for a Crystal formula field: single quotes doubled and, when asked, the whole text
        ''' put between single quotes as a formula string literal.
        ''' </summary>
        <Extension>
        Public Function ToCrystal(ByVal text As String, Optional ByVal withQuotes As Boolean = False) As String
            Dim escaped As String = If(text, "").Replace("'", "''").Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            Return If(withQuotes, "'" & escaped & "'", escaped)
        End Function

        ''' <summary>True when the value equals one of the given values.</summary>
        <Extension>
        Public Function IsIn(Of T)(ByVal value As T, ByVal ParamArray values() As T) As Boolean
            Return values IsNot Nothing AndAlso values.Contains(value)
        End Function
        ''' <summary>
        ''' The name of a school term: "1.º Período"; abreviado gives "1.º P". Term 0 or less is no
        ''' term and gives an empty text.
        ''' </summary>
        <Extension>
        Public Function ToStringPeriodo(ByVal periodo As Integer, Optional ByVal abreviado As Boolean = False) As String
            If periodo <= 0 Then Return String.Empty
            Return If(abreviado, periodo & ".º P", periodo & ".º Período")
        End Function

        ''' <summary>Gives the table the columns Key (Integer) and Value (String).</summary>
        <Extension>
        Public Sub SetStructure(ByVal dt As DataTable)
            SetStructure(Of Integer, String)(dt)
        End Sub

        ''' <summary>Gives the table the columns Key and Value, of the given types.</summary>
        <Extension>
        Public Sub SetStructure(Of TKey, TValue)(ByVal dt As DataTable)
            dt.Columns.Add("Key", Collections.Dictionaries.ColumnType(GetType(TKey)))
            dt.Columns.Add("Value", Collections.Dictionaries.ColumnType(GetType(TValue)))
        End Sub

        ''' <summary>Sets the column to the value in every row of the table.</summary>
        <Extension>
        Public Sub SetValue(ByVal dt As DataTable, ByVal column As String, ByVal value As Object)
            For Each r As DataRow In dt.Rows
                r(column) = If(value, DBNull.Value)
            Next
        End Sub

        ''' <summary>A copy of the list.</summary>
        <Extension>
        Public Function Clone(Of T)(ByVal list As List(Of T)) As List(Of T)
            Return If(list Is Nothing, Nothing, New List(Of T)(list))
        End Function

        ''' <summary>A copy of the list whose items are copies too (made through their JSON form).</summary>
        <Extension>
        Public Function DeepClone(Of T)(ByVal list As List(Of T)) As List(Of T)
            If list Is Nothing Then Return Nothing
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of T))(Newtonsoft.Json.JsonConvert.SerializeObject(list))
        End Function

        ''' <summary>A new list holding the items of the collection, as T.</summary>
        <Extension>
        Public Function Clone(Of T)(ByVal items As IEnumerable) As List(Of T)
            If items Is Nothing Then Return Nothing
            Return items.Cast(Of T)().ToList()
        End Function

        ''' <summary>True when the table has rows.</summary>
        <Extension>
        Public Function HasRows(ByVal dt As DataTable) As Boolean
            Return dt IsNot Nothing AndAlso dt.Rows.Count > 0
        End Function

        ''' <summary>True when one of the tables of the set has rows.</summary>
        <Extension>
        Public Function HasRows(ByVal ds As DataSet) As Boolean
            Return ds IsNot Nothing AndAlso ds.Tables.Cast(Of DataTable)().Any(Function(t) t.Rows.Count > 0)
        End Function

        ''' <summary>A new table with the columns given as pairs of name and type: ("Key", GetType(Integer), "Value", GetType(String)).</summary>
        Public Function BuildDataTable(ByVal ParamArray nameTypePairs() As Object) As DataTable
            Dim dt As New DataTable()
            For i = 0 To nameTypePairs.Length - 2 Step 2
                dt.Columns.Add(CStr(nameTypePairs(i)), If(TryCast(nameTypePairs(i + 1), Type), GetType(String)))
            Next
            Return dt
        End Function

        ''' <summary>Runs the action on every item.</summary>
        <Extension>
        Public Sub ForEach(Of T)(ByVal items As IEnumerable(Of T), ByVal action As Action(Of T))
            For Each item In items.ToList()
                action(item)
            Next
        End Sub

        ''' <summary>The text cut into consecutive pieces of at most size characters.</summary>
        <Extension>
        Public Function MidToList(ByVal text As String, ByVal size As Integer) As List(Of String)
            Dim result As New List(Of String)
            If String.IsNullOrEmpty(text) Then Return result
            Dim i As Integer = 0
            While i < text.Length
                result.Add(text.Substring(i, Math.Min(size, text.Length - i)))
                i += size
            End While
            Return result
        End Function

        ''' <summary>Disposes every stream of the list and empties it.</summary>
        <Extension>
        Public Sub Clean(ByVal streams As List(Of IO.Stream))
            If streams Is Nothing Then Return
            For Each s In streams
                If s IsNot Nothing Then s.Dispose()
            Next
            streams.Clear()
        End Sub

        ''' <summary>Disposes every named stream of the list and empties it.</summary>
        <Extension>
        Public Sub Clean(ByVal streams As List(Of Tuple(Of String, IO.Stream)))
            If streams Is Nothing Then Return
            For Each s In streams
                If s IsNot Nothing AndAlso s.Item2 IsNot Nothing Then s.Item2.Dispose()
            Next
            streams.Clear()
        End Sub

    End Module

End Namespace
