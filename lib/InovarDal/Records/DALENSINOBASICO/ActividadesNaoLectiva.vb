' Record class of the table ActividadesNaoLectivas (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class ActividadesNaoLectiva
        Inherits ActiveRecord(Of ActividadesNaoLectiva)

        ''' <summary>
        ''' Table description shared by every instance of this class. It stays Nothing until Schema
        ''' is first read. Being Shared, it is not part of an instance's state, so the Serializable
        ''' attribute never writes it out with a record.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Marks the record as new through the ActiveRecord base, so a later save inserts a row
        ''' instead of updating an existing one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills the record from the row whose primary key equals keyID, that key being
        ''' Pk_ActividadesNaoLectivas as declared in Schema.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by any single column. Pass a name from Columns so that it matches the schema
        ''' spelling exactly.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Lazy build: the first read creates the table with its two columns and caches it,
                ' and every later read returns that same object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("ActividadesNaoLectivas", "Regulares")
                    ' Only the key column gets the two extra True flags; the other column keeps
                    ' the defaults.
                    t.AddColumn("Pk_ActividadesNaoLectivas", DbType.Int32, True, True)
                    t.AddColumn("CorrespondeciaOficial", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_ActividadesNaoLectivas As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_ActividadesNaoLectivas)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ActividadesNaoLectivas, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ActividadesNaoLectivasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_ActividadesNaoLectivas")
            End Get
        End Property

        Public Property CorrespondeciaOficial As String
            Get
                Return GetColumnValue(Of String)(Columns.CorrespondeciaOficial)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CorrespondeciaOficial, value)
            End Set
        End Property

        Public Shared ReadOnly Property CorrespondeciaOficialColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CorrespondeciaOficial")
            End Get
        End Property

        ''' <summary>
        ''' These constants must match the AddColumn names character for character, because the
        ''' properties look up column values through them.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_ActividadesNaoLectivas As String = "Pk_ActividadesNaoLectivas"
            Public Const CorrespondeciaOficial As String = "CorrespondeciaOficial"
        End Class

    End Class

End Namespace
