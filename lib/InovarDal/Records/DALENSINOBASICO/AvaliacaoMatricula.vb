' Record class of the table AvaliacaoMatricula (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class AvaliacaoMatricula
        Inherits ActiveRecord(Of AvaliacaoMatricula)

        ''' <summary>
        ''' Cache for the shared table description; it stays Nothing until the Schema getter fills
        ''' it.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A record built here is flagged as new, so saving it through ActiveRecord inserts a row
        ''' rather than updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' keyID is matched against Pk_AvaliacaoMatricula, the column declared with the key flags
        ''' below.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Looks the record up by a named column. The name should come from Columns so that it
        ''' agrees with the schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' On first access the table is described and stored; afterwards the same instance
                ' is returned, and GetSchema shares it too.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("AvaliacaoMatricula", "Regulares")
                    ' The two True flags set the key column apart from Avaliacao, which uses the
                    ' defaults.
                    t.AddColumn("Pk_AvaliacaoMatricula", DbType.Int32, True, True)
                    t.AddColumn("Avaliacao", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Lets the ActiveRecord base work with the same cached table that the Shared Schema
        ''' property builds.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_AvaliacaoMatricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_AvaliacaoMatricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_AvaliacaoMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_AvaliacaoMatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_AvaliacaoMatricula")
            End Get
        End Property

        Public Property Avaliacao As String
            Get
                Return GetColumnValue(Of String)(Columns.Avaliacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Avaliacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property AvaliacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Avaliacao")
            End Get
        End Property

        ''' <summary>
        ''' Names used by the typed properties. Renaming a column means changing its entry here, in
        ''' AddColumn and in the matching Column accessor, which repeats the name as a literal.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_AvaliacaoMatricula As String = "Pk_AvaliacaoMatricula"
            Public Const Avaliacao As String = "Avaliacao"
        End Class

    End Class

End Namespace
