' Record class of the table Profissao_Misi (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class Profissao_Misi
        Inherits ActiveRecord(Of Profissao_Misi)

        ''' <summary>
        ''' Built once on the first read of Schema and then reused by every Profissao_Misi instance
        ''' and by GetSchema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates a record not yet in the table; MarkNew marks it new, so saving inserts a row
        ''' instead of updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key column Pk_Profissao_Misi equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where the named column holds columnValue; pass a Columns constant as
        ''' columnName so the name matches the schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Profissao_Misi", "Inovar")
                    ' Only the key is added with the two True arguments; Classe_Id is Int32 like
                    ' the key but is registered as an ordinary column.
                    t.AddColumn("Pk_Profissao_Misi", DbType.Int32, True, True)
                    t.AddColumn("Classe_Id", DbType.Int32)
                    t.AddColumn("Profissao", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Profissao_Misi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Profissao_Misi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Profissao_Misi, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_Profissao_MisiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Profissao_Misi")
            End Get
        End Property

        ''' <summary>
        ''' Read and written by column name through the base class, like every property of this
        ''' record; no conversion happens here beyond the Integer type argument.
        ''' </summary>
        Public Property Classe_Id As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Classe_Id)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Classe_Id, value)
            End Set
        End Property

        Public Shared ReadOnly Property Classe_IdColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Classe_Id")
            End Get
        End Property

        Public Property Profissao As String
            Get
                Return GetColumnValue(Of String)(Columns.Profissao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Profissao, value)
            End Set
        End Property

        Public Shared ReadOnly Property ProfissaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Profissao")
            End Get
        End Property

        ''' <summary>
        ''' The properties find their values by these names, so renaming a column means changing the
        ''' name in Schema, this constant and the literal in the matching Column property together.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Profissao_Misi As String = "Pk_Profissao_Misi"
            Public Const Classe_Id As String = "Classe_Id"
            Public Const Profissao As String = "Profissao"
        End Class

    End Class

End Namespace
