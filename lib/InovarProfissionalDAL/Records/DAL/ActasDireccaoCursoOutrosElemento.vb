' Record class of the table ActasDireccaoCursoOutrosElementos (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class ActasDireccaoCursoOutrosElemento
        Inherits ActiveRecord(Of ActasDireccaoCursoOutrosElemento)

        ''' <summary>
        ''' Shared by all instances and built only once, on the first read of Schema. GetSchema, the
        ''' static column properties and the ActiveRecord base all read the table definition from
        ''' here.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' MarkNew flags the empty record as not yet stored, so the base class treats a later save
        ''' as an insert rather than an update.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key equals keyID. Pk_ActasDireccaoCursoOutrosElementos is the only
        ''' column added with the two extra True flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by matching any column. For example, passing Columns.Fk_ActaDireccaoCurso
        ''' and 42 reads a row whose Fk_ActaDireccaoCurso is 42. Use a Columns constant so the name
        ''' matches the schema exactly.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The null check makes the build lazy. Later calls skip it and return the cached
                ' table.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("ActasDireccaoCursoOutrosElementos", "Profissional")
                    t.AddColumn("Pk_ActasDireccaoCursoOutrosElementos", DbType.Int32, True, True)
                    t.AddColumn("Disciplina", DbType.String)
                    t.AddColumn("Fk_ActaDireccaoCurso", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_ActasDireccaoCursoOutrosElementos As Integer
            Get
                ' The typed getter looks the value up by the column-name string, so the constant
                ' must equal the name given to AddColumn.
                Return GetColumnValue(Of Integer)(Columns.Pk_ActasDireccaoCursoOutrosElementos)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ActasDireccaoCursoOutrosElementos, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ActasDireccaoCursoOutrosElementosColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_ActasDireccaoCursoOutrosElementos")
            End Get
        End Property

        Public Property Disciplina As String
            Get
                Return GetColumnValue(Of String)(Columns.Disciplina)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Disciplina, value)
            End Set
        End Property

        Public Shared ReadOnly Property DisciplinaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Disciplina")
            End Get
        End Property

        Public Property Fk_ActaDireccaoCurso As Integer
            Get
                ' This is a plain Int32 column holding the integer that links the row to another
                ' record. No lookup of that record happens in this class.
                Return GetColumnValue(Of Integer)(Columns.Fk_ActaDireccaoCurso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ActaDireccaoCurso, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ActaDireccaoCursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ActaDireccaoCurso")
            End Get
        End Property

        ''' <summary>
        ''' These constants are the keys used by GetColumnValue and SetColumnValue. Each one must
        ''' match, character for character, a name passed to AddColumn in Schema, or the property
        ''' reads and writes a column the schema does not describe.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_ActasDireccaoCursoOutrosElementos As String = "Pk_ActasDireccaoCursoOutrosElementos"
            Public Const Disciplina As String = "Disciplina"
            Public Const Fk_ActaDireccaoCurso As String = "Fk_ActaDireccaoCurso"
        End Class

    End Class

    <Serializable>
    Public Partial Class ActasDireccaoCursoOutrosElementoCollection
        Inherits ActiveList(Of ActasDireccaoCursoOutrosElemento, ActasDireccaoCursoOutrosElementoCollection)
    End Class

End Namespace
