' Record class of the table Ao_Municipio (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALMISI
    <Serializable>
    Public Partial Class Ao_Municipio
        Inherits ActiveRecord(Of Ao_Municipio)

        ''' <summary>
        ''' Table description for Ao_Municipio, shared by all instances and left Nothing until
        ''' Schema first runs.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Starts an unsaved record; MarkNew makes the next save an insert.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads a row by the value of any named column.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Builds the Table once and caches it in _schema for every later read.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Ao_Municipio", "Inovar")
                    ' The two extra True flags are given to this first column only.
                    t.AddColumn("Pk_Ao_Municipio", DbType.Int32, True, True)
                    t.AddColumn("Designacao", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base maps columns through this, so it hands back the same shared
        ''' Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Ao_Municipio As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Ao_Municipio)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Ao_Municipio, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_Ao_MunicipioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Ao_Municipio")
            End Get
        End Property

        Public Property Designacao As String
            Get
                ' Gets Designacao as a String, keyed by the name in Columns.
                Return GetColumnValue(Of String)(Columns.Designacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Designacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property DesignacaoColumn As TableSchema.TableColumn
            Get
                ' The literal has to stay identical to the AddColumn name for this column.
                Return Schema.GetColumn("Designacao")
            End Get
        End Property

        ''' <summary>
        ''' Column names used by the accessors; a change here must be matched in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Ao_Municipio As String = "Pk_Ao_Municipio"
            Public Const Designacao As String = "Designacao"
        End Class

    End Class

End Namespace
