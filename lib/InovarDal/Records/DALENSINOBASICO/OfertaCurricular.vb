' Record class of the table OfertaCurricular (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class OfertaCurricular
        Inherits ActiveRecord(Of OfertaCurricular)

        ''' <summary>
        ''' Each record class keeps its own _schema, so OfertaCurricular and the other record
        ''' classes never share one table description.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills this instance from the row whose primary key equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Alternative lookup by any column, for example Columns.Fk_Turma with a class key, instead
        ''' of the primary key.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' Fk_MatrizCurricular and Fk_Turma are plain Int32 columns here; the schema
                    ' records no link to the tables they point to.
                    Dim t As New TableSchema.Table("OfertaCurricular", "Regulares")
                    t.AddColumn("Pk_OfertaCurricular", DbType.Int32, True, True)
                    t.AddColumn("Fk_MatrizCurricular", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Setting the key goes through SetColumnValue like any other column; the value is held in
        ''' the record until the base class writes it.
        ''' </summary>
        Public Property Pk_OfertaCurricular As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_OfertaCurricular)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_OfertaCurricular, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_OfertaCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_OfertaCurricular")
            End Get
        End Property

        ''' <summary>
        ''' The getter uses the name in Columns while Fk_MatrizCurricularColumn uses a literal, and
        ''' both must equal the name given to AddColumn.
        ''' </summary>
        Public Property Fk_MatrizCurricular As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_MatrizCurricular)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_MatrizCurricular, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_MatrizCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_MatrizCurricular")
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
        ''' Column names for the accessors above; the collection class below holds lists of these
        ''' records.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_OfertaCurricular As String = "Pk_OfertaCurricular"
            Public Const Fk_MatrizCurricular As String = "Fk_MatrizCurricular"
            Public Const Fk_Turma As String = "Fk_Turma"
        End Class

    End Class

    <Serializable>
    Public Partial Class OfertaCurricularCollection
        Inherits ActiveList(Of OfertaCurricular, OfertaCurricularCollection)
    End Class

End Namespace
