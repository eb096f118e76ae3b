' Record class of the table Pessoal (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALPESSOAL
    <Serializable>
    Public Partial Class Pessoal
        Inherits ActiveRecord(Of Pessoal)

        ''' <summary>
        ''' Built on the first read of Schema and then shared by every Pessoal record and by
        ''' GetSchema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A record that is not yet in the table; MarkNew makes saving it insert a row instead of
        ''' updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key column Pk_Pessoal equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where the named column holds columnValue; columnName should be a Columns
        ''' constant so it matches the schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The second argument is "Pessoal" here, where the DALMISI records pass
                    ' "Inovar"; only the key column is added with the two True arguments, while
                    ' Fk_TabelaUtilizadores is an ordinary Int32 column and Nome an ordinary
                    ' string column.
                    Dim t As New TableSchema.Table("Pessoal", "Pessoal")
                    t.AddColumn("Pk_Pessoal", DbType.Int32, True, True)
                    t.AddColumn("Fk_TabelaUtilizadores", DbType.Int32)
                    t.AddColumn("Nome", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Pessoal As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Pessoal)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Pessoal, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_PessoalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Pessoal")
            End Get
        End Property

        ''' <summary>
        ''' Fk_TabelaUtilizadores is read and written as a plain Integer by column name; this record
        ''' does not load any related row from it.
        ''' </summary>
        Public Property Fk_TabelaUtilizadores As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_TabelaUtilizadores)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_TabelaUtilizadores, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_TabelaUtilizadoresColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_TabelaUtilizadores")
            End Get
        End Property

        Public Property Nome As String
            Get
                Return GetColumnValue(Of String)(Columns.Nome)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Nome, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Nome")
            End Get
        End Property

        ''' <summary>
        ''' The properties read and write through these names, so each must equal the name in Schema
        ''' and the literal in the matching Column property; renaming a column means changing all
        ''' three.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Pessoal As String = "Pk_Pessoal"
            Public Const Fk_TabelaUtilizadores As String = "Fk_TabelaUtilizadores"
            Public Const Nome As String = "Nome"
        End Class

    End Class

End Namespace
