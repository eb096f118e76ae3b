' Record class of the table Nacionalidade_Misi (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class Nacionalidade_Misi
        Inherits ActiveRecord(Of Nacionalidade_Misi)

        ''' <summary>
        ''' Table description shared by every Nacionalidade_Misi instance; it is Nothing until first
        ''' read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Marks a new record, so its first save inserts a row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a row whose column columnName holds columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The Table is created only once and cached for all later reads.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Nacionalidade_Misi", "Inovar")
                    ' Only this first column gets the two extra True flags; Nacionalidade is a
                    ' plain string.
                    t.AddColumn("Pk_Nacionalidade_Misi", DbType.Int32, True, True)
                    t.AddColumn("Nacionalidade", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base reads its mapping through this shared Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Nacionalidade_Misi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Nacionalidade_Misi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Nacionalidade_Misi, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_Nacionalidade_MisiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Nacionalidade_Misi")
            End Get
        End Property

        Public Property Nacionalidade As String
            Get
                ' Reads Nacionalidade as a String via the name in Columns.
                Return GetColumnValue(Of String)(Columns.Nacionalidade)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Nacionalidade, value)
            End Set
        End Property

        Public Shared ReadOnly Property NacionalidadeColumn As TableSchema.TableColumn
            Get
                ' The literal must match the AddColumn name exactly.
                Return Schema.GetColumn("Nacionalidade")
            End Get
        End Property

        ''' <summary>
        ''' Constants used by the accessors; each must name a column added in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Nacionalidade_Misi As String = "Pk_Nacionalidade_Misi"
            Public Const Nacionalidade As String = "Nacionalidade"
        End Class

    End Class

End Namespace
