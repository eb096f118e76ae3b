' Stand-in for the SubSonic data-access library (queries): Select ... From ... Where ... built into
' real SQL, with the values as parameters, and run over ADO.NET.

Namespace SubSonic

    Public Enum AggregateFunction
        Count
        Sum
        Avg
        Min
        Max
        StDev
        Var
        GroupBy
    End Enum

    ''' <summary>An aggregate (or GROUP BY) column of a Select.</summary>
    Public Class Aggregate
        Public Property ColumnName As String
        Public Property [Alias] As String
        Public Property AggregateType As AggregateFunction

        Public Sub New(columnName As String, aggregateType As AggregateFunction)
            Me.New(columnName, columnName, aggregateType)
        End Sub

        Public Sub New(columnName As String, [alias] As String, aggregateType As AggregateFunction)
            Me.ColumnName = columnName
            Me.Alias = [alias]
            Me.AggregateType = aggregateType
        End Sub

        Public Sub New(column As TableSchema.TableColumn, aggregateType As AggregateFunction)
            Me.New(column.QualifiedName, column.ColumnName, aggregateType)
        End Sub

        Public Sub New(column As TableSchema.TableColumn, [alias] As String, aggregateType As AggregateFunction)
            Me.New(column.QualifiedName, [alias], aggregateType)
        End Sub

        Public Shared Function Count(columnName As String) As Aggregate
            Return New Aggregate(columnName, AggregateFunction.Count)
        End Function
        Public Shared Function Count(columnName As String, [alias] As String) As Aggregate
            Return New Aggregate(columnName, [alias], AggregateFunction.Count)
        End Function
        Public Shared Function Sum(columnName As String, [alias] As String) As Aggregate
            Return New Aggregate(columnName, [alias], AggregateFunction.Sum)
        End Function
        Public Shared Function Max(columnName As String, [alias] As String) As Aggregate
            Return New Aggregate(columnName, [alias], AggregateFunction.Max)
        End Function
        Public Shared Function Min(columnName As String, [alias] As String) As Aggregate
            Return New Aggregate(columnName, [alias], AggregateFunction.Min)
        End Function
        Public Shared Function GroupBy(columnName As String, [alias] As String) As Aggregate
            Return New Aggregate(columnName, [alias], AggregateFunction.GroupBy)
        End Function

        Friend Function SelectText(q As SqlQuery) As String
            Dim col = q.Qualify(ColumnName)
            Dim expr As String
            Select Case AggregateType
                Case AggregateFunction.GroupBy : expr = col
                Case AggregateFunction.Avg : expr = "AVG(" & col & ")"
                Case AggregateFunction.StDev : expr = "STDDEV(" & col & ")"
                Case AggregateFunction.Var : expr = "VARIANCE(" & col & ")"
                Case Else : expr = AggregateType.ToString().ToUpperInvariant() & "(" & col & ")"
            End Select
            If String.IsNullOrEmpty([Alias]) Then Return expr
            Return expr & " AS " & [Alias]
        End Function
    End Class

    ''' <summary>A Where/And/Or condition waiting for its comparison.</summary>
    Public Class Constraint
        Private ReadOnly _query As SqlQuery
        Private ReadOnly _conj As String
        Private ReadOnly _column As String

        Friend Sub New(query As SqlQuery, conj As String, column As String)
            _query = query
            _conj = conj
            _column = column
        End Sub

        Private Function Add(comp As Comparison, value As Object) As SqlQuery
            _query.AddConstraint(_conj, _column, comp, value)
            Return _query
        End Function

        Public Function IsEqualTo(value As Object) As SqlQuery
            Return Add(Comparison.Equals, value)
        End Function
        Public Function IsNotEqualTo(value As Object) As SqlQuery
            Return Add(Comparison.NotEquals, value)
        End Function
        Public Function IsGreaterThan(value As Object) As SqlQuery
            Return Add(Comparison.GreaterThan, value)
        End Function
        Public Function IsGreaterThanOrEqualTo(value As Object) As SqlQuery
            Return Add(Comparison.GreaterOrEquals, value)
        End Function
        Public Function IsLessThan(value As Object) As SqlQuery
            Return Add(Comparison.LessThan, value)
        End Function
        Public Function IsLessThanOrEqualTo(value As Object) As SqlQuery
            Return Add(Comparison.LessOrEquals, value)
        End Function
        Public Function [Like](value As Object) As SqlQuery
            Return Add(Comparison.Like, value)
        End Function
        Public Function NotLike(value As Object) As SqlQuery
            Return Add(Comparison.NotLike, value)
        End Function
        Public Function IsNull() As SqlQuery
            Return Add(Comparison.Is, DBNull.Value)
        End Function
        Public Function IsNotNull() As SqlQuery
            Return Add(Comparison.IsNot, DBNull.Value)
        End Function
        Public Function [In](ParamArray values As Object()) As SqlQuery
            Return Add(Comparison.In, values)
        End Function
        Public Function [In](values As IEnumerable) As SqlQuery
            Return Add(Comparison.In, values)
        End Function
        Public Function NotIn(values As IEnumerable) As SqlQuery
            Return Add(Comparison.NotIn, values)
        End Function
        Public Function IsBetweenAnd(value1 As Object, value2 As Object) As SqlQuery
            Return Add(Comparison.BetweenAnd, New Object() {value1, value2})
        End Function
    End Class

    Public Class SqlQuery

        Private ReadOnly _provider As String
        Private ReadOnly _columns As New List(Of String)
        Private ReadOnly _aggregates As New List(Of Aggregate)
        Private ReadOnly _tables As New List(Of TableSchema.Table)
        Private ReadOnly _joins As New List(Of String)
        Private ReadOnly _wheres As New List(Of String)
        Private ReadOnly _orders As New List(Of String)
        Private ReadOnly _params As New List(Of KeyValuePair(Of String, Object))
        Private _distinct As Boolean
        Private _top As String

        Public Sub New(providerName As String)
            _provider = providerName
        End Sub

        Public Sub New(providerName As String, ParamArray columns As String())
            Me.New(providerName)
            If columns IsNot Nothing Then _columns.AddRange(columns)
        End Sub

        Public Sub New(providerName As String, ParamArray aggregates As Aggregate())
            Me.New(providerName)
            If aggregates IsNot Nothing Then _aggregates.AddRange(aggregates)
        End Sub

        Public ReadOnly Property ProviderName As String
            Get
                Return If(_provider, If(_tables.Count > 0, _tables(0).Provider, Nothing))
            End Get
        End Property

        ''' <summary>A column name of one of the query's tables, written with its table.</summary>
        Friend Function Qualify(name As String) As String
            If name Is Nothing Then Return name
            Dim n = name.Trim()
            For Each t In _tables
                Dim c = t.GetColumn(n)
                If c IsNot Nothing Then Return c.QualifiedName
            Next
            Return n
        End Function

        Public Function From(table As TableSchema.Table) As SqlQuery
            _tables.Add(table)
            Return Me
        End Function

        ''' <summary>A table known by its name only: its rows are read with SELECT *.</summary>
        Public Function From(tableName As String) As SqlQuery
            _tables.Add(New TableSchema.Table(tableName, ProviderName))
            Return Me
        End Function

        Public Function Distinct() As SqlQuery
            _distinct = True
            Return Me
        End Function

        Public Function Top(count As String) As SqlQuery
            _top = count
            Return Me
        End Function

        Private Function Join(kind As String, fromColumn As TableSchema.TableColumn, toColumn As TableSchema.TableColumn) As SqlQuery
            _tables.Add(fromColumn.Table)
            _joins.Add(kind & " " & fromColumn.Table.TableName & " ON " & fromColumn.QualifiedName & " = " & toColumn.QualifiedName)
            Return Me
        End Function

        Public Function InnerJoin(fromColumn As TableSchema.TableColumn, toColumn As TableSchema.TableColumn) As SqlQuery
            Return Join("INNER JOIN", fromColumn, toColumn)
        End Function

        Public Function LeftOuterJoin(fromColumn As TableSchema.TableColumn, toColumn As TableSchema.TableColumn) As SqlQuery
            Return Join("LEFT OUTER JOIN", fromColumn, toColumn)
        End Function

        Public Function Where(columnName As String) As Constraint
            Return New Constraint(Me, "AND", columnName)
        End Function
        Public Function Where(column As TableSchema.TableColumn) As Constraint
            Return New Constraint(Me, "AND", column.QualifiedName)
        End Function
        Public Function [And](columnName As String) As Constraint
            Return New Constraint(Me, "AND", columnName)
        End Function
        Public Function [And](column As TableSchema.TableColumn) As Constraint
            Return New Constraint(Me, "AND", column.QualifiedName)
        End Function
        Public Function [Or](columnName As String) As Constraint
            Return New Constraint(Me, "OR", columnName)
        End Function
        Public Function [Or](column As TableSchema.TableColumn) As Constraint
            Return New Constraint(Me, "OR", column.QualifiedName)
        End Function

        Private _openExpression As Boolean

        ''' <summary>AND ( condition ... : the group ends with CloseExpression.</summary>
        Public Function AndExpression(columnName As String) As Constraint
            _openExpression = True
            Return New Constraint(Me, "AND", columnName)
        End Function

        Public Function OrExpression(columnName As String) As Constraint
            _openExpression = True
            Return New Constraint(Me, "OR", columnName)
        End Function

        Public Function CloseExpression() As SqlQuery
            If _wheres.Count > 0 Then _wheres(_wheres.Count - 1) &= ")"
            Return Me
        End Function

        Private Function NewParam(value As Object) As String
            Dim name = "p" & _params.Count
            _params.Add(New KeyValuePair(Of String, Object)(name, If(value, DBNull.Value)))
            Return "@" & name
        End Function

        Private Function FindColumn(name As String) As TableSchema.TableColumn
            If name Is Nothing Then Return Nothing
            Dim n = name.Trim()
            Dim dot = n.LastIndexOf("."c)
            For Each t In _tables
                If dot > 0 Then
                    If String.Equals(t.TableName, n.Substring(0, dot), StringComparison.OrdinalIgnoreCase) Then Return t.GetColumn(n.Substring(dot + 1))
                Else
                    Dim c = t.GetColumn(n)
                    If c IsNot Nothing Then Return c
                End If
            Next
            Return Nothing
        End Function

        Friend Sub AddConstraint(conj As String, column As String, comp As Comparison, value As Object)
            Dim col = Qualify(column)
            Dim sc = FindColumn(column)
            If sc IsNot Nothing Then
                If TypeOf value Is Object() AndAlso comp = Comparison.BetweenAnd Then
                    value = DirectCast(value, Object()).Select(Function(v) DataService.Coerce(v, sc.DataType)).ToArray()
                ElseIf TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String AndAlso Not TypeOf value Is Byte() Then
                    Dim l As New List(Of Object)
                    For Each v In DirectCast(value, IEnumerable)
                        l.Add(DataService.Coerce(v, sc.DataType))
                    Next
                    value = l
                ElseIf comp <> Comparison.Is AndAlso comp <> Comparison.IsNot AndAlso comp <> Comparison.Like AndAlso comp <> Comparison.NotLike Then
                    value = DataService.Coerce(value, sc.DataType)
                End If
            End If
            Dim cond As String
            Select Case comp
                Case Comparison.Equals : cond = col & " = " & NewParam(value)
                Case Comparison.NotEquals : cond = col & " <> " & NewParam(value)
                Case Comparison.GreaterThan : cond = col & " > " & NewParam(value)
                Case Comparison.GreaterOrEquals : cond = col & " >= " & NewParam(value)
                Case Comparison.LessThan : cond = col & " < " & NewParam(value)
                Case Comparison.LessOrEquals : cond = col & " <= " & NewParam(value)
                Case Comparison.Like : cond = col & " LIKE " & NewParam(value)
                Case Comparison.NotLike : cond = col & " NOT LIKE " & NewParam(value)
                Case Comparison.Is : cond = col & " IS NULL"
                Case Comparison.IsNot : cond = col & " IS NOT NULL"
                Case Comparison.BetweenAnd
                    Dim vs = DirectCast(value, Object())
                    cond = col & " BETWEEN " & NewParam(vs(0)) & " AND " & NewParam(vs(1))
                Case Comparison.In, Comparison.NotIn
                    Dim items As New List(Of String)
                    If TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String Then
                        For Each v In DirectCast(value, IEnumerable)
                            items.Add(NewParam(v))
                        Next
                    Else
                        items.Add(NewParam(value))
                    End If
                    If items.Count = 0 Then
                        cond = If(comp = Comparison.In, "1 = 0", "1 = 1")
                    Else
                        cond = col & If(comp = Comparison.In, " IN (", " NOT IN (") & String.Join(", ", items) & ")"
                    End If
                Case Else : cond = col & " = " & NewParam(value)
            End Select
            If _openExpression Then
                cond = "(" & cond
                _openExpression = False
            End If
            If _wheres.Count = 0 Then
                _wheres.Add(cond)
            Else
                _wheres.Add(conj & " " & cond)
            End If
        End Sub

        Friend Sub AddOrder(order As String)
            _orders.Add(order)
        End Sub

        Public Function OrderAsc(ParamArray columns As String()) As SqlQuery
            For Each c In columns
                _orders.Add(Qualify(c) & " ASC")
            Next
            Return Me
        End Function

        Public Function OrderDesc(ParamArray columns As String()) As SqlQuery
            For Each c In columns
                _orders.Add(Qualify(c) & " DESC")
            Next
            Return Me
        End Function

        ''' <summary>The SQL text of the query (values appear as @p0, @p1, ... parameters).</summary>
        Public Function BuildSqlStatement() As String
            Dim sb As New Text.StringBuilder("SELECT ")
            If _distinct Then sb.Append("DISTINCT ")
            Dim items As New List(Of String)
            For Each c In _columns
                items.Add(Qualify(c))
            Next
            For Each a In _aggregates
                items.Add(a.SelectText(Me))
            Next
            If items.Count = 0 Then
                For Each t In _tables.Take(1).Where(Function(x) x.Columns.Count > 0)
                    items.AddRange(t.Columns.Select(Function(c) c.QualifiedName))
                Next
            End If
            If items.Count = 0 Then items.Add("*")
            sb.Append(String.Join(", ", items))
            If _tables.Count > 0 Then
                sb.Append(" FROM ").Append(_tables(0).TableName)
                For Each j In _joins
                    sb.Append(" ").Append(j)
                Next
            End If
            If _wheres.Count > 0 Then sb.Append(" WHERE ").Append(String.Join(" ", _wheres))
            Dim groups = _aggregates.Where(Function(a) a.AggregateType = AggregateFunction.GroupBy).ToList()
            If groups.Count > 0 AndAlso groups.Count < _aggregates.Count + _columns.Count Then
                sb.Append(" GROUP BY ").Append(String.Join(", ", groups.Select(Function(a) Qualify(a.ColumnName))))
            ElseIf groups.Count > 0 Then
                sb.Append(" GROUP BY ").Append(String.Join(", ", groups.Select(Function(a) Qualify(a.ColumnName))))
            End If
            If _orders.Count > 0 Then sb.Append(" ORDER BY ").Append(String.Join(", ", _orders))
            ' The row cap is always written as a LIMIT clause at the end of the statement.
            ' SubSonic instead lets the provider's SQL generator choose the form, and for SQL
            ' Server that is TOP n right after SELECT.
            If Not String.IsNullOrEmpty(_top) Then sb.Append(" LIMIT ").Append(CInt(_top))
            Return sb.ToString()
        End Function

        Public Function ExecuteDataSet() As DataSet
            Dim ds As New DataSet()
            ds.Tables.Add(DataService.GetDataTable(ProviderName, BuildSqlStatement(), _params))
            Return ds
        End Function

        Public Function ExecuteScalar() As Object
            Return DataService.ExecuteScalar(ProviderName, BuildSqlStatement(), _params)
        End Function

        Public Function ExecuteScalar(Of T)() As T
            Dim v = ExecuteScalar()
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
            Return CType(v, T)
        End Function

        Public Function GetRecordCount() As Integer
            ' This stub loads every matching row into a DataSet and counts them in memory.
            ' SubSonic's GetRecordCount asks the database for the count with a COUNT query built
            ' by its SQL generator.
            Return ExecuteDataSet().Tables(0).Rows.Count
        End Function

        ''' <summary>The first row as a record, or Nothing when there is none.</summary>
        Public Function ExecuteSingle(Of T As {IRecordBase, New})() As T
            Dim dt = ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As New T()
            r.Load(dt.Rows(0))
            Return r
        End Function

        Public Function ExecuteAsCollection(Of ListType As {IAbstractList, New})() As ListType
            Dim l As New ListType()
            l.LoadFromTable(ExecuteDataSet().Tables(0))
            Return l
        End Function

        ''' <summary>Each row as an object of T, its properties filled from the columns of the same name.</summary>
        Public Function ExecuteTypedList(Of T As New)() As List(Of T)
            Dim dt = ExecuteDataSet().Tables(0)
            Dim result As New List(Of T)
            Dim props = GetType(T).GetProperties().Where(Function(p) p.CanWrite).ToList()
            For Each r As DataRow In dt.Rows
                Dim item As New T()
                For Each p In props
                    If dt.Columns.Contains(p.Name) AndAlso Not TypeOf r(p.Name) Is DBNull Then
                        Dim target = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                        Dim v = r(p.Name)
                        If target.IsEnum Then
                            v = [Enum].ToObject(target, v)
                        ElseIf Not target.IsInstanceOfType(v) AndAlso TypeOf v Is IConvertible Then
                            v = Convert.ChangeType(v, target, Globalization.CultureInfo.InvariantCulture)
                        End If
                        p.SetValue(item, v, Nothing)
                    End If
                Next
                result.Add(item)
            Next
            Return result
        End Function

    End Class

    ''' <summary>A query that starts with SELECT.</summary>
    Public Class [Select]
        Inherits SqlQuery

        Public Sub New(providerName As String)
            MyBase.New(providerName)
        End Sub

        Public Sub New(providerName As String, ParamArray columns As String())
            MyBase.New(providerName, columns)
        End Sub

        Public Sub New(providerName As String, ParamArray aggregates As Aggregate())
            MyBase.New(providerName, aggregates)
        End Sub
    End Class

End Namespace
