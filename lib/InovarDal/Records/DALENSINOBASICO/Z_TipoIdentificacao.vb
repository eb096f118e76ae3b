' Record class of the table Z_TipoIdentificacao (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class Z_TipoIdentificacao
        Inherits ActiveRecord(Of Z_TipoIdentificacao)

        ''' <summary>
        ''' Holds the table layout built by Schema. Because it is Shared, one instance serves every
        ''' Z_TipoIdentificacao object, and it stays Nothing until Schema is first read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A record created this way is marked new, so the base class treats it as a row still to
        ''' be inserted rather than one loaded from the table.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills the record from the row whose primary key equals keyID, using the key column
        ''' defined in Schema.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where columnName holds columnValue; a constant from Columns keeps the name
        ''' in line with Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' Runs only while _schema is Nothing, so later reads return the same table
                    ' object and every property sees the same column definitions.
                    Dim t As New TableSchema.Table("Z_TipoIdentificacao", "Regulares")
                    ' Only the key column is added with the two extra True flags; the other
                    ' columns pass just a name and a DbType.
                    t.AddColumn("Pk_Z_TipoIdentificacao", DbType.Int32, True, True)
                    t.AddColumn("Abreviatura", DbType.String)
                    t.AddColumn("Designacao", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Z_TipoIdentificacao As Integer
            Get
                ' The name passed here comes from Columns and must match the name given to
                ' AddColumn in Schema, or the lookup cannot find the column.
                Return GetColumnValue(Of Integer)(Columns.Pk_Z_TipoIdentificacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Z_TipoIdentificacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_Z_TipoIdentificacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Z_TipoIdentificacao")
            End Get
        End Property

        Public Property Abreviatura As String
            Get
                Return GetColumnValue(Of String)(Columns.Abreviatura)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Abreviatura, value)
            End Set
        End Property

        Public Shared ReadOnly Property AbreviaturaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Abreviatura")
            End Get
        End Property

        Public Property Designacao As String
            Get
                Return GetColumnValue(Of String)(Columns.Designacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Designacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property DesignacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Designacao")
            End Get
        End Property

        ''' <summary>
        ''' These are compile-time strings, so callers can name columns in queries without loading
        ''' the schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Z_TipoIdentificacao As String = "Pk_Z_TipoIdentificacao"
            Public Const Abreviatura As String = "Abreviatura"
            Public Const Designacao As String = "Designacao"
        End Class

    End Class

End Namespace
