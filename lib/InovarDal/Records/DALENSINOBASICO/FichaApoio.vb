' Record class of the table FichaApoio (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class FichaApoio
        Inherits ActiveRecord(Of FichaApoio)

        ''' <summary>
        ''' Lazily built table description, shared by all FichaApoio instances.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Marks the record as new, so saving it inserts a row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Loads the FichaApoio row whose primary key equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads the first row where columnName equals columnValue.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' Registers the key and two Int32 references. The field is assigned only after
                    ' all three are added.
                    Dim t As New TableSchema.Table("FichaApoio", "Regulares")
                    t.AddColumn("Pk_FichaApoio", DbType.Int32, True, True)
                    t.AddColumn("Fk_Disciplina", DbType.Int32)
                    t.AddColumn("Fk_ProfessorApoio", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' The base ActiveRecord reads the table and columns through this override, so it
            ' relies on the same shared Schema.
            Return Schema
        End Function

        Public Property Pk_FichaApoio As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_FichaApoio)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_FichaApoio, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_FichaApoioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_FichaApoio")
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
        ''' The value is handled as a plain Integer in both directions and goes through the
        ''' Fk_ProfessorApoio constant.
        ''' </summary>
        Public Property Fk_ProfessorApoio As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ProfessorApoio)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ProfessorApoio, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ProfessorApoioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ProfessorApoio")
            End Get
        End Property

        ''' <summary>
        ''' Getters and setters locate values by these strings, so each must equal its AddColumn
        ''' name.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_FichaApoio As String = "Pk_FichaApoio"
            Public Const Fk_Disciplina As String = "Fk_Disciplina"
            Public Const Fk_ProfessorApoio As String = "Fk_ProfessorApoio"
        End Class

    End Class

End Namespace
