' Record class of the table MatriculaAlunoFCT (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class MatriculaAlunoFCT
        Inherits ActiveRecord(Of MatriculaAlunoFCT)

        ''' <summary>
        ''' Holds the table description for MatriculaAlunoFCT. It is shared by every instance of
        ''' this class and stays Nothing until Schema is first read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record that is marked as new, so a later save through the ActiveRecord
        ''' base inserts a row instead of updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose primary key equals keyID. For example, New MatriculaAlunoFCT(5)
        ''' reads the row with Pk_MatriculaAlunoFCT = 5.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by matching one column to a value. For example, passing Columns.Fk_Aluno and
        ''' 12 looks up the row with Fk_Aluno = 12.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Builds the description once, on first access, under provider "Profissional".
                ' Every later read returns the same cached object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("MatriculaAlunoFCT", "Profissional")
                    ' Only the key column gets the two extra True arguments, which sets it apart
                    ' from the two foreign-key columns.
                    t.AddColumn("Pk_MatriculaAlunoFCT", DbType.Int32, True, True)
                    t.AddColumn("Fk_Aluno", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The base class calls this to learn which table and columns the record maps to. It hands
        ''' back the cached Schema rather than building a new one.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_MatriculaAlunoFCT As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoFCT)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_MatriculaAlunoFCT, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_MatriculaAlunoFCTColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_MatriculaAlunoFCT")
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
        ''' These names must match the AddColumn names and the GetColumn literals, or a lookup by
        ''' name will not find the column.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_MatriculaAlunoFCT As String = "Pk_MatriculaAlunoFCT"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const Fk_Turma As String = "Fk_Turma"
        End Class

    End Class

End Namespace
