' Record class of the table Professor (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DALIDENT
    <Serializable>
    Public Partial Class Professor
        Inherits ActiveRecord(Of Professor)

        ''' <summary>
        ''' Cache of the table description, shared by all Professor instances; it stays Nothing
        ''' until Schema is first read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key equals keyID, through the ActiveRecord base.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by matching columnName against columnValue; pass one of the Columns constants so
        ''' that the name matches the schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The table is built on first access only; later reads return the same table
                ' object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Professor", "Identificacao")
                    ' Pk_Professor is the key column; GetSchema hands this same description to the
                    ' base class.
                    t.AddColumn("Pk_Professor", DbType.Int32, True, True)
                    t.AddColumn("Nome", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Reads and writes go through the Columns constants, which must equal the names given to
        ''' AddColumn in Schema or the value is not found.
        ''' </summary>
        Public Property Pk_Professor As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Professor)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Professor, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ProfessorColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Professor")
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
        ''' Column names kept as constants, shared by the typed properties and usable by callers of
        ''' LoadByParam.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Professor As String = "Pk_Professor"
            Public Const Nome As String = "Nome"
        End Class

    End Class

End Namespace
