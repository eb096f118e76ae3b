' Record class of the table Distritos_Misi (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class Distritos_Misi
        Inherits ActiveRecord(Of Distritos_Misi)

        ''' <summary>
        ''' Table description shared by all Distritos_Misi records, built on first use.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Marks the object as new, so saving it inserts a row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a row whose named column holds the given value.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The first read creates and caches the Table; later reads reuse it.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Distritos_Misi", "Inovar")
                    ' The two extra True flags go to this first column only; Distrito is a plain
                    ' string.
                    t.AddColumn("Pk_Distritos_Misi", DbType.Int32, True, True)
                    t.AddColumn("Distrito", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base gets its table and columns through this shared Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Distritos_Misi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Distritos_Misi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Distritos_Misi, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_Distritos_MisiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Distritos_Misi")
            End Get
        End Property

        Public Property Distrito As String
            Get
                ' Reads Distrito as a String, keyed by the name in Columns.
                Return GetColumnValue(Of String)(Columns.Distrito)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Distrito, value)
            End Set
        End Property

        Public Shared ReadOnly Property DistritoColumn As TableSchema.TableColumn
            Get
                ' Has to equal the name passed to AddColumn.
                Return Schema.GetColumn("Distrito")
            End Get
        End Property

        ''' <summary>
        ''' Constants the accessors use; each has to match a name in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Distritos_Misi As String = "Pk_Distritos_Misi"
            Public Const Distrito As String = "Distrito"
        End Class

    End Class

End Namespace
