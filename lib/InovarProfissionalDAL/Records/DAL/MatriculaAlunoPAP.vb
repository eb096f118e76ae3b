' Record class of the table MatriculaAlunoPAP (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class MatriculaAlunoPAP
        Inherits ActiveRecord(Of MatriculaAlunoPAP)

        ''' <summary>
        ''' Holds the cached table description for MatriculaAlunoPAP. It is shared by all instances
        ''' of this class and starts as Nothing.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Starts a blank record marked as new, so saving it inserts a row; no database read
        ''' happens here.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills the record from the row with this primary key. For example, keyID 7 reads the row
        ''' with Pk_MatriculaAlunoPAP = 7.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Fills the record from a row where the named column equals the value. For example,
        ''' "Projecto" with a project title matches on that text column.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Creates the four-column description only on the first access, then keeps it in
                ' _schema for reuse.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("MatriculaAlunoPAP", "Profissional")
                    ' This is the key column, and it is the only one passed the two extra True
                    ' flags.
                    t.AddColumn("Pk_MatriculaAlunoPAP", DbType.Int32, True, True)
                    t.AddColumn("Fk_Aluno", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    ' Projecto is the only text column in this table. The other three columns are
                    ' Int32.
                    t.AddColumn("Projecto", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base relies on this override to know the table name, the provider and
        ''' the columns when it loads or saves.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_MatriculaAlunoPAP As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoPAP)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_MatriculaAlunoPAP, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_MatriculaAlunoPAPColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_MatriculaAlunoPAP")
            End Get
        End Property

        Public Property Fk_Aluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Aluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Aluno, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_AlunoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Aluno")
            End Get
        End Property

        Public Property Fk_Turma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Turma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Turma, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Turma")
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes the text value through the base record's column store. The key comes
        ''' from Columns.Projecto, so it must stay spelled as in AddColumn.
        ''' </summary>
        Public Property Projecto As String
            Get
                Return GetColumnValue(Of String)(Columns.Projecto)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Projecto, value)
            End Set
        End Property

        Public Shared ReadOnly Property ProjectoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Projecto")
            End Get
        End Property

        ''' <summary>
        ''' These constants are the keys the property accessors use. A rename here must be mirrored
        ''' in AddColumn and in the GetColumn literals.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_MatriculaAlunoPAP As String = "Pk_MatriculaAlunoPAP"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const Fk_Turma As String = "Fk_Turma"
            Public Const Projecto As String = "Projecto"
        End Class

    End Class

End Namespace
