' Record class of the table NivelEnsino (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class NivelEnsino
        Inherits ActiveRecord(Of NivelEnsino)

        ''' <summary>
        ''' Cached table description shared by all NivelEnsino records.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' MarkNew flags the record as unsaved, so the next save inserts it.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a row by matching columnName against columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Built on the first read; each later read returns the same cached Table.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("NivelEnsino", "Inovar")
                    ' Only this first column carries the two extra True flags; Designacao is a
                    ' plain string.
                    t.AddColumn("Pk_NivelEnsino", DbType.Int32, True, True)
                    t.AddColumn("Designacao", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base gets its table and column mapping from this shared Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_NivelEnsino As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_NivelEnsino)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_NivelEnsino, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_NivelEnsinoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_NivelEnsino")
            End Get
        End Property

        Public Property Designacao As String
            Get
                ' Reads Designacao as a String using the name in Columns.
                Return GetColumnValue(Of String)(Columns.Designacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Designacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property DesignacaoColumn As TableSchema.TableColumn
            Get
                ' Has to stay equal to the name passed to AddColumn.
                Return Schema.GetColumn("Designacao")
            End Get
        End Property

        ''' <summary>
        ''' Constants shared by the accessors; a rename here must be matched in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_NivelEnsino As String = "Pk_NivelEnsino"
            Public Const Designacao As String = "Designacao"
        End Class

    End Class

End Namespace
