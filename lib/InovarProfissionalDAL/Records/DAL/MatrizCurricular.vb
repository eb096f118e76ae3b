' Record class of the table MatrizCurricular (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class MatrizCurricular
        Inherits ActiveRecord(Of MatrizCurricular)

        ''' <summary>
        ''' Holds the shared, lazily built description of the MatrizCurricular table.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Produces a new, unsaved record, so a save through the base class inserts a row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Reads the row whose Pk_MatrizCurricular equals keyID. For example, keyID 3 loads row 3.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Reads a row by one column's value. For example, Columns.Fk_Disciplina with 40 matches
        ''' the row with Fk_Disciplina = 40.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The description is created on the first read of Schema and reused after that.
                ' Each row of this table links three other records by integer key.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("MatrizCurricular", "Profissional")
                    ' The two True arguments mark this as the key column. The three foreign keys
                    ' below are added without them.
                    t.AddColumn("Pk_MatrizCurricular", DbType.Int32, True, True)
                    t.AddColumn("Fk_ComponenteFormacao", DbType.Int32)
                    t.AddColumn("Fk_Disciplina", DbType.Int32)
                    ' Fk_GrupoOpcaoDisciplinar is stored as Int32 like the other foreign keys, and
                    ' its property below is typed Integer to match.
                    t.AddColumn("Fk_GrupoOpcaoDisciplinar", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The base class asks for the schema through this method, and it receives the single
        ''' cached instance.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_MatrizCurricular As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_MatrizCurricular)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_MatrizCurricular, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_MatrizCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_MatrizCurricular")
            End Get
        End Property

        Public Property Fk_ComponenteFormacao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ComponenteFormacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ComponenteFormacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ComponenteFormacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ComponenteFormacao")
            End Get
        End Property

        Public Property Fk_Disciplina As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Disciplina)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Disciplina, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_DisciplinaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Disciplina")
            End Get
        End Property

        ''' <summary>
        ''' The getter converts the stored column value to Integer by the name in Columns. The
        ''' setter stores the new value in the record so that a later save writes it.
        ''' </summary>
        Public Property Fk_GrupoOpcaoDisciplinar As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_GrupoOpcaoDisciplinar)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, value)
            End Set
        End Property

        ''' <summary>
        ''' Looks up the column object by a literal name, which must stay identical to the AddColumn
        ''' name or the lookup fails.
        ''' </summary>
        Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_GrupoOpcaoDisciplinar")
            End Get
        End Property

        ''' <summary>
        ''' These constants give one spelling for each column name, used by the instance accessors.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_MatrizCurricular As String = "Pk_MatrizCurricular"
            Public Const Fk_ComponenteFormacao As String = "Fk_ComponenteFormacao"
            Public Const Fk_Disciplina As String = "Fk_Disciplina"
            Public Const Fk_GrupoOpcaoDisciplinar As String = "Fk_GrupoOpcaoDisciplinar"
        End Class

    End Class

End Namespace
