' Stand-in for the SubSonic data-access library (records): a record keeps the values of one row
' of its table, loads it by key or by a column's value and saves it back (INSERT or UPDATE).

Namespace SubSonic

    ''' <summary>What a query needs to fill a record or a list of records.</summary>
    Public Interface IRecordBase
        Function GetSchema() As TableSchema.Table
        Sub Load(row As DataRow)
    End Interface

    Public Interface IAbstractList
        Function GetSchema() As TableSchema.Table
        Sub LoadFromTable(dt As DataTable)
    End Interface

    <Serializable>
    Public MustInherit Class ActiveRecord(Of T As {ActiveRecord(Of T), New})
        Implements IRecordBase

        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _dirty As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private _isNew As Boolean = True
        Private _isLoaded As Boolean

        ''' <summary>The table that the record class describes.</summary>
        Public MustOverride Function GetSchema() As TableSchema.Table Implements IRecordBase.GetSchema

        Public ReadOnly Property IsNew As Boolean
            Get
                Return _isNew
            End Get
        End Property

        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return _isLoaded
            End Get
        End Property

        Public ReadOnly Property IsDirty As Boolean
            Get
                Return _dirty.Count > 0
            End Get
        End Property

        Public Sub MarkNew()
            _isNew = True
        End Sub

        Public Sub MarkOld()
            _isNew = False
        End Sub

        Public Sub MarkClean()
            _dirty.Clear()
        End Sub

        Public Function GetColumnValue(Of TValue)(columnName As String) As TValue
            Dim v As Object = Nothing
            If Not _values.TryGetValue(columnName, v) OrElse v Is Nothing OrElse TypeOf v Is DBNull Then
                Return Nothing
            End If
            Return ConvertTo(Of TValue)(v)
        End Function

        Public Function GetColumnValue(columnName As String) As Object
            Dim v As Object = Nothing
            If _values.TryGetValue(columnName, v) AndAlso v IsNot Nothing Then Return v
            Return DBNull.Value
        End Function

        ''' <summary>True when the column holds a value (not NULL).</summary>
        Public Function HasColumnValue(columnName As String) As Boolean
            Dim v As Object = Nothing
            Return _values.TryGetValue(columnName, v) AndAlso v IsNot Nothing AndAlso Not TypeOf v Is DBNull
        End Function

        Public Sub SetColumnValue(columnName As String, value As Object)
            _values(columnName) = If(value Is Nothing, DBNull.Value, value)
            _dirty.Add(columnName)
        End Sub

        Friend Shared Function ConvertTo(Of TValue)(v As Object) As TValue
            If TypeOf v Is TValue Then Return DirectCast(v, TValue)
            Dim target = GetType(TValue)
            Dim u = Nullable.GetUnderlyingType(target)
            If u IsNot Nothing Then target = u
            If target.IsEnum Then Return DirectCast([Enum].ToObject(target, v), TValue)
            If target Is GetType(Boolean) AndAlso TypeOf v Is String Then Return DirectCast(CObj(CBool(v)), TValue)
            If target Is GetType(Object) Then Return DirectCast(v, TValue)
            Return DirectCast(Convert.ChangeType(v, target, Globalization.CultureInfo.InvariantCulture), TValue)
        End Function

        ''' <summary>Fills the record from a row of its table.</summary>
        Public Sub Load(row As DataRow) Implements IRecordBase.Load
            _values.Clear()
            _dirty.Clear()
            For Each c In GetSchema().Columns
                If row.Table.Columns.Contains(c.ColumnName) Then _values(c.ColumnName) = row(c.ColumnName)
            Next
            _isNew = False
            _isLoaded = True
        End Sub

        Public Sub Load(dt As DataTable)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then Load(dt.Rows(0))
        End Sub

        Friend Shared Function SelectList(schema As TableSchema.Table) As String
            Return String.Join(", ", schema.Columns.Select(Function(c) c.QualifiedName))
        End Function

        Public Sub LoadByKey(keyID As Object)
            Dim pk = GetSchema().PrimaryKey
            LoadByParam(pk.ColumnName, keyID)
        End Sub

        Public Sub LoadByParam(columnName As String, paramValue As Object)
            Dim schema = GetSchema()
            Dim col = schema.GetColumn(columnName)
            Dim name = If(col Is Nothing, columnName, col.ColumnName)
            Dim sql = "SELECT " & SelectList(schema) & " FROM " & schema.TableName & " WHERE " & name & " = @p0 LIMIT 1"
            Dim v = If(col Is Nothing, paramValue, DataService.Coerce(paramValue, col.DataType))
            Dim dt = DataService.GetDataTable(schema.Provider, sql, {New KeyValuePair(Of String, Object)("p0", v)})
            If dt.Rows.Count > 0 Then
                Load(dt.Rows(0))
            Else
                _isNew = True
                _isLoaded = False
            End If
        End Sub

        ''' <summary>Writes the record: INSERT when new (the key that the database gives is kept), else UPDATE of its changed columns.</summary>
        Public Overridable Sub Save()
            Dim schema = GetSchema()
            Dim pk = schema.PrimaryKey
            Dim pars As New List(Of KeyValuePair(Of String, Object))
            If _isNew Then
                Dim cols = schema.Columns.Where(Function(c) _dirty.Contains(c.ColumnName) AndAlso Not (c.AutoIncrement AndAlso Not HasColumnValue(c.ColumnName))).ToList()
                Dim sql As String
                If cols.Count = 0 Then
                    sql = "INSERT INTO " & schema.TableName & " DEFAULT VALUES"
                Else
                    For i = 0 To cols.Count - 1
                        pars.Add(New KeyValuePair(Of String, Object)("p" & i, DataService.Coerce(_values(cols(i).ColumnName), cols(i).DataType)))
                    Next
                    sql = "INSERT INTO " & schema.TableName & " (" & String.Join(", ", cols.Select(Function(c) c.ColumnName)) & ") VALUES (" &
                          String.Join(", ", Enumerable.Range(0, cols.Count).Select(Function(i) "@p" & i)) & ")"
                End If
                If pk IsNot Nothing Then
                    sql &= " RETURNING " & pk.ColumnName
                    Dim key = DataService.ExecuteScalar(schema.Provider, sql, pars)
                    If key IsNot Nothing Then _values(pk.ColumnName) = key
                Else
                    DataService.ExecuteQuery(schema.Provider, sql, pars)
                End If
                _isNew = False
                _isLoaded = True
            Else
                Dim cols = schema.Columns.Where(Function(c) _dirty.Contains(c.ColumnName) AndAlso Not c.IsPrimaryKey).ToList()
                If cols.Count > 0 AndAlso pk IsNot Nothing Then
                    For i = 0 To cols.Count - 1
                        pars.Add(New KeyValuePair(Of String, Object)("p" & i, DataService.Coerce(_values(cols(i).ColumnName), cols(i).DataType)))
                    Next
                    pars.Add(New KeyValuePair(Of String, Object)("pk", DataService.Coerce(GetColumnValue(pk.ColumnName), pk.DataType)))
                    Dim sql = "UPDATE " & schema.TableName & " SET " & String.Join(", ", Enumerable.Range(0, cols.Count).Select(Function(i) cols(i).ColumnName & " = @p" & i)) &
                              " WHERE " & pk.ColumnName & " = @pk"
                    DataService.ExecuteQuery(schema.Provider, sql, pars)
                End If
            End If
            _dirty.Clear()
        End Sub

        ''' <summary>
        ''' The user name is ignored and no audit column is set here, whereas SubSonic's
        ''' ActiveRecord fills the CreatedBy, CreatedOn, ModifiedBy and ModifiedOn columns on save
        ''' when the table has them.
        ''' </summary>
        Public Overridable Sub Save(userName As String)
            Save()
        End Sub

        ''' <summary>
        ''' The user ID is ignored as well, so this save behaves exactly like the parameterless
        ''' Save.
        ''' </summary>
        Public Overridable Sub Save(userID As Integer)
            Save()
        End Sub

        ''' <summary>Deletes the record's row.</summary>
        Public Sub Delete()
            Dim schema = GetSchema()
            Dim pk = schema.PrimaryKey
            DataService.ExecuteQuery(schema.Provider, "DELETE FROM " & schema.TableName & " WHERE " & pk.ColumnName & " = @pk",
                                     {New KeyValuePair(Of String, Object)("pk", GetColumnValue(pk.ColumnName))})
            _isNew = True
        End Sub

        Public Shared Function Delete(keyID As Object) As Integer
            ' This always runs a real DELETE, whereas SubSonic's static Delete issues an UPDATE
            ' that marks the row as deleted when the table has a Deleted or IsDeleted column.
            Dim schema = New T().GetSchema()
            Dim pk = schema.PrimaryKey
            Return DataService.ExecuteQuery(schema.Provider, "DELETE FROM " & schema.TableName & " WHERE " & pk.ColumnName & " = @pk",
                                            {New KeyValuePair(Of String, Object)("pk", keyID)})
        End Function

        Public Shared Function FetchByID(keyID As Object) As T
            Dim r As New T()
            r.LoadByKey(keyID)
            Return If(r.IsLoaded, r, Nothing)
        End Function

    End Class

End Namespace
