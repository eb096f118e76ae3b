' Stand-in for the SubSonic data-access library (schema part): tables and columns that the
' program's DAL record classes describe, used to build and run SQL over ADO.NET.

Namespace SubSonic

    Public Class TableSchema

        Public Class Table
            Public Property Name As String
            Public Property TableName As String
            Public Property SchemaName As String = "dbo"
            ''' <summary>Name of the connection string (settings file) of the table's database.</summary>
            Public Property Provider As String
            Public ReadOnly Property Columns As New TableColumnCollection()

            Public Sub New(tableName As String, providerName As String)
                Me.Name = tableName
                Me.TableName = tableName
                Me.Provider = providerName
            End Sub

            Public ReadOnly Property PrimaryKey As TableColumn
                Get
                    Return Columns.FirstOrDefault(Function(c) c.IsPrimaryKey)
                End Get
            End Property

            Public ReadOnly Property QualifiedName As String
                Get
                    ' Gives the bare table name and ignores SchemaName, whereas SubSonic's own
                    ' Table qualifies the name with its schema, quoted for the provider.
                    Return TableName
                End Get
            End Property

            Public Function AddColumn(columnName As String, dataType As DbType, Optional isPrimaryKey As Boolean = False, Optional autoIncrement As Boolean = False) As TableColumn
                Dim c As New TableColumn(Me, columnName, dataType, isPrimaryKey, autoIncrement)
                Columns.Add(c)
                Return c
            End Function

            Public Function GetColumn(columnName As String) As TableColumn
                Return Columns.GetColumn(columnName)
            End Function

            Public Overrides Function ToString() As String
                Return TableName
            End Function
        End Class

        Public Class TableColumn
            Public Property Table As Table
            Public Property ColumnName As String
            Public Property DataType As DbType
            Public Property IsPrimaryKey As Boolean
            Public Property AutoIncrement As Boolean
            Public Property IsNullable As Boolean = True

            Public Sub New(table As Table, columnName As String, dataType As DbType, isPrimaryKey As Boolean, autoIncrement As Boolean)
                Me.Table = table
                Me.ColumnName = columnName
                Me.DataType = dataType
                Me.IsPrimaryKey = isPrimaryKey
                Me.AutoIncrement = autoIncrement
                Me.IsNullable = Not isPrimaryKey
            End Sub

            Public ReadOnly Property PropertyName As String
                Get
                    Return ColumnName
                End Get
            End Property

            Public ReadOnly Property QualifiedName As String
                Get
                    ' Joins only the table and column names, with no schema or quoting, unlike
                    ' SubSonic's own column, which builds its qualified name through the provider.
                    Return Table.TableName & "." & ColumnName
                End Get
            End Property

            Public ReadOnly Property IsNumeric As Boolean
                Get
                    Select Case DataType
                        Case DbType.Int16, DbType.Int32, DbType.Int64, DbType.Decimal, DbType.Double, DbType.Single, DbType.Byte, DbType.Currency
                            Return True
                    End Select
                    Return False
                End Get
            End Property

            Public Overrides Function ToString() As String
                Return ColumnName
            End Function
        End Class

        Public Class TableColumnCollection
            Inherits List(Of TableColumn)

            Public Function GetColumn(columnName As String) As TableColumn
                If columnName Is Nothing Then Return Nothing
                Dim n = columnName.Trim()
                Return Me.FirstOrDefault(Function(c) String.Equals(c.ColumnName, n, StringComparison.OrdinalIgnoreCase))
            End Function

            Public Overloads Function Contains(columnName As String) As Boolean
                Return GetColumn(columnName) IsNot Nothing
            End Function
        End Class

    End Class

End Namespace
