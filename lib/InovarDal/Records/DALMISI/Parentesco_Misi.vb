' Record class of the table Parentesco_Misi (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class Parentesco_Misi
        Inherits ActiveRecord(Of Parentesco_Misi)

        ''' <summary>
        ''' Built on the first read of Schema and then shared by every Parentesco_Misi instance and
        ''' by GetSchema, so all records of the type use one schema object.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates a record that is not yet in the table; MarkNew flags it as new, so saving it
        ''' adds a row rather than updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills the record from the row whose key, Pk_Parentesco_Misi, equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Fills the record from a row where the named column holds columnValue; columnName should
        ''' be one of the Columns constants below.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Parentesco_Misi", "Inovar")
                    ' The key column is the only one added with the two extra True arguments;
                    ' Parentesco is a plain string column.
                    t.AddColumn("Pk_Parentesco_Misi", DbType.Int32, True, True)
                    t.AddColumn("Parentesco", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Parentesco_Misi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Parentesco_Misi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Parentesco_Misi, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_Parentesco_MisiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Parentesco_Misi")
            End Get
        End Property

        Public Property Parentesco As String
            Get
                Return GetColumnValue(Of String)(Columns.Parentesco)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Parentesco, value)
            End Set
        End Property

        Public Shared ReadOnly Property ParentescoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Parentesco")
            End Get
        End Property

        ''' <summary>
        ''' The typed properties read and write through these names, so each must equal the name
        ''' registered in Schema and the literal in the matching Column property.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Parentesco_Misi As String = "Pk_Parentesco_Misi"
            Public Const Parentesco As String = "Parentesco"
        End Class

    End Class

End Namespace
