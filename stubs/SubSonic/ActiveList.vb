' Stand-in for the SubSonic data-access library (lists): a list of records of one table, filtered
' with Where and filled with Load.

Namespace SubSonic

    <Serializable>
    Public Class ActiveList(Of ItemType As {ActiveRecord(Of ItemType), New}, ListType As {ActiveList(Of ItemType, ListType), New})
        Inherits List(Of ItemType)
        Implements IAbstractList

        Private ReadOnly _wheres As New List(Of Where)
        Private ReadOnly _orderBy As New List(Of String)

        Public Function GetSchema() As TableSchema.Table Implements IAbstractList.GetSchema
            Return New ItemType().GetSchema()
        End Function

        Public Function Where(columnName As String, value As Object) As ListType
            Return Where(columnName, Comparison.Equals, value)
        End Function

        Public Function Where(columnName As String, comp As Comparison, value As Object) As ListType
            _wheres.Add(New Where() With {.ColumnName = columnName, .Comparison = comp, .ParameterValue = value})
            Return DirectCast(Me, ListType)
        End Function

        Public Function Where(w As Where) As ListType
            _wheres.Add(w)
            Return DirectCast(Me, ListType)
        End Function

        Public Function OrderByAsc(columnName As String) As ListType
            _orderBy.Add(columnName & " ASC")
            Return DirectCast(Me, ListType)
        End Function

        Public Function OrderByDesc(columnName As String) As ListType
            _orderBy.Add(columnName & " DESC")
            Return DirectCast(Me, ListType)
        End Function

        ''' <summary>Reads the rows that the Where filters choose.</summary>
        Public Function Load() As ListType
            Dim schema = GetSchema()
            Dim q As New SqlQuery(schema.Provider)
            q.From(schema)
            For Each w In _wheres
                ' Every filter is joined with AND, whatever its Comparison value. The filter and
                ' order lists are never cleared, so a second Load repeats them along with any
                ' added since.
                q.AddConstraint("AND", w.ColumnName, w.Comparison, w.ParameterValue)
            Next
            For Each o In _orderBy
                q.AddOrder(o)
            Next
            LoadFromTable(q.ExecuteDataSet().Tables(0))
            Return DirectCast(Me, ListType)
        End Function

        Public Sub LoadFromTable(dt As DataTable) Implements IAbstractList.LoadFromTable
            ' Clearing first makes each load replace the list's rows instead of adding to them.
            Me.Clear()
            For Each r As DataRow In dt.Rows
                Dim rec As New ItemType()
                rec.Load(r)
                Me.Add(rec)
            Next
        End Sub

        Public Function GetList() As List(Of ItemType)
            Return New List(Of ItemType)(Me)
        End Function

        Public Sub SaveAll()
            For Each rec In Me
                rec.Save()
            Next
        End Sub

        Public Function ToDataTable() As DataTable
            Dim schema = GetSchema()
            Dim dt As New DataTable(schema.TableName)
            For Each c In schema.Columns
                dt.Columns.Add(c.ColumnName, GetType(Object))
            Next
            For Each rec In Me
                dt.Rows.Add(schema.Columns.Select(Function(c) rec.GetColumnValue(c.ColumnName)).ToArray())
            Next
            Return dt
        End Function

    End Class

    Public Class Where
        Public Property ColumnName As String
        Public Property Comparison As Comparison = Comparison.Equals
        Public Property ParameterValue As Object
    End Class

    Public Enum Comparison
        Equals
        NotEquals
        [Like]
        NotLike
        GreaterThan
        GreaterOrEquals
        LessThan
        LessOrEquals
        Blank
        [Is]
        [IsNot]
        [In]
        NotIn
        OpenParentheses
        CloseParentheses
        BetweenAnd
    End Enum

End Namespace
