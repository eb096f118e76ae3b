' Record class of the table CorrespondenciaTipoDisciplinasSecundario (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class CorrespondenciaTipoDisciplinasSecundario
        Inherits ActiveRecord(Of CorrespondenciaTipoDisciplinasSecundario)

        ''' <summary>
        ''' Shared by every CorrespondenciaTipoDisciplinasSecundario instance and filled on the
        ''' first read of Schema, so the column list is built once, not once per record.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record. MarkNew flags it as new, so a later save through the
        ''' ActiveRecord base inserts a row instead of updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key column equals keyID. The key column is the one declared with the
        ''' two extra True arguments in Schema.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by any column. columnName should be one of the Columns constants, because only
        ''' those names exist in the table built by Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The table is built fully in the local t before it is stored. If AddColumn
                    ' throws, _schema stays Nothing and the next read of Schema builds it again.
                    Dim t As New TableSchema.Table("CorrespondenciaTipoDisciplinasSecundario", "Regulares")
                    ' Only this column gets the two extra True arguments. The two Fk_ columns are
                    ' plain Int32 columns.
                    t.AddColumn("Pk_CorrespondenciaTipoDisciplinasSecundario", DbType.Int32, True, True)
                    t.AddColumn("Fk_MatrizCurricular", DbType.Int32)
                    t.AddColumn("Fk_TipoDisciplina", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Hands the base class the same cached table, so GetColumnValue, SetColumnValue and the
        ''' loading constructors all work from this one column list.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_CorrespondenciaTipoDisciplinasSecundario As Integer
            Get
                ' Reads through the Columns constant. That string must equal the name given to
                ' AddColumn in Schema, since both must name the same column.
                Return GetColumnValue(Of Integer)(Columns.Pk_CorrespondenciaTipoDisciplinasSecundario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_CorrespondenciaTipoDisciplinasSecundario, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_CorrespondenciaTipoDisciplinasSecundarioColumn As TableSchema.TableColumn
            Get
                ' Uses a literal name, not the Columns constant. Renaming a column therefore means
                ' changing Schema, Columns and this getter together.
                Return Schema.GetColumn("Pk_CorrespondenciaTipoDisciplinasSecundario")
            End Get
        End Property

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

        Public Property Fk_TipoDisciplina As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_TipoDisciplina)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_TipoDisciplina, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_TipoDisciplinaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_TipoDisciplina")
            End Get
        End Property

        ''' <summary>
        ''' Column-name constants used by the property accessors. Callers can also pass them to the
        ''' (columnName, columnValue) constructor.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_CorrespondenciaTipoDisciplinasSecundario As String = "Pk_CorrespondenciaTipoDisciplinasSecundario"
            Public Const Fk_MatrizCurricular As String = "Fk_MatrizCurricular"
            Public Const Fk_TipoDisciplina As String = "Fk_TipoDisciplina"
        End Class

    End Class

End Namespace
