' Record class of the table AvaliacaoMatriculaTurma (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class AvaliacaoMatriculaTurma
        Inherits ActiveRecord(Of AvaliacaoMatriculaTurma)

        ''' <summary>
        ''' Shared cache for the table description. It is empty until the first read of Schema or
        ''' GetSchema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Marks a fresh record as new, so that the base class inserts it on save.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_AvaliacaoMatriculaTurma equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by a column chosen by name, for example Columns.Fk_Matricula together with an
        ''' Integer value.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Built once with four Int32 columns, then reused. Only the key column receives
                ' the two True flags.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("AvaliacaoMatriculaTurma", "Regulares")
                    t.AddColumn("Pk_AvaliacaoMatriculaTurma", DbType.Int32, True, True)
                    ' The three Fk_ columns are declared as DbType.Int32, which is why their
                    ' properties below are typed Integer. Changing a DbType here without changing
                    ' the GetColumnValue type argument would make the two disagree.
                    t.AddColumn("Fk_AvaliacaoMatricula", DbType.Int32)
                    t.AddColumn("Fk_Matricula", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Hands the base class the same cached table that Schema returns, so the instance and
        ''' static paths see one schema object.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_AvaliacaoMatriculaTurma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_AvaliacaoMatriculaTurma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_AvaliacaoMatriculaTurma, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_AvaliacaoMatriculaTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_AvaliacaoMatriculaTurma")
            End Get
        End Property

        ''' <summary>
        ''' Integer value of Fk_AvaliacaoMatricula. It has the same type as AvaliacaoMatricula's
        ''' key, so it can be passed to that class's New(keyID).
        ''' </summary>
        Public Property Fk_AvaliacaoMatricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_AvaliacaoMatricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_AvaliacaoMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_AvaliacaoMatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_AvaliacaoMatricula")
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes Fk_Matricula through the Columns constant rather than a literal string.
        ''' </summary>
        Public Property Fk_Matricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Matricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Matricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_MatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Matricula")
            End Get
        End Property

        ''' <summary>
        ''' Read through GetColumnValue(Of Integer), to match the Int32 declared in Schema.
        ''' </summary>
        Public Property Fk_Turma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Turma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Turma, value)
            End Set
        End Property

        ''' <summary>
        ''' Looks up the column by a literal name that must stay equal to Columns.Fk_Turma and to
        ''' the AddColumn call.
        ''' </summary>
        Public Shared ReadOnly Property Fk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Turma")
            End Get
        End Property

        ''' <summary>
        ''' One constant per AddColumn call, four in all, each spelled exactly as in the schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_AvaliacaoMatriculaTurma As String = "Pk_AvaliacaoMatriculaTurma"
            Public Const Fk_AvaliacaoMatricula As String = "Fk_AvaliacaoMatricula"
            Public Const Fk_Matricula As String = "Fk_Matricula"
            Public Const Fk_Turma As String = "Fk_Turma"
        End Class

    End Class

End Namespace
