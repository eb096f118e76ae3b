' Record class of the table Curso (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class Curso
        Inherits ActiveRecord(Of Curso)

        ''' <summary>
        ''' Table description for Curso, cached for all instances and created the first time Schema
        ''' is read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' Marks the record as not yet stored, so saving it goes through an insert.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' keyID is matched against Pk_Curso, the only column declared here with the extra True
            ' flags.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' For example, New Curso(Curso.Columns.Codigo_Interno, 5) loads a course by its
            ' internal code rather than by its key.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' If building the table throws before the assignment, _schema stays Nothing and
                ' the next access tries again.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Curso", "Regulares")
                    t.AddColumn("Pk_Curso", DbType.Int32, True, True)
                    ' Codigo_Interno is a separate Int32 column from Pk_Curso, so a course's
                    ' internal code and its key are independent values.
                    t.AddColumn("Codigo_Interno", DbType.Int32)
                    ' DecretoLei is stored as text, not as a number or a reference to another
                    ' table.
                    t.AddColumn("DecretoLei", DbType.String)
                    t.AddColumn("Nome", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' Every Curso instance returns the same cached table, so the base class sees one
            ' consistent set of four columns.
            Return Schema
        End Function

        Public Property Pk_Curso As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Curso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Curso, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_CursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Curso")
            End Get
        End Property

        Public Property Codigo_Interno As Integer
            Get
                ' The Integer type here must stay in step with the DbType.Int32 declared in Schema
                ' if the column type changes.
                Return GetColumnValue(Of Integer)(Columns.Codigo_Interno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Codigo_Interno, value)
            End Set
        End Property

        Public Shared ReadOnly Property Codigo_InternoColumn As TableSchema.TableColumn
            Get
                ' Looks the column up by a literal name that must match both Schema and
                ' Columns.Codigo_Interno.
                Return Schema.GetColumn("Codigo_Interno")
            End Get
        End Property

        Public Property DecretoLei As String
            Get
                Return GetColumnValue(Of String)(Columns.DecretoLei)
            End Get
            Set(value As String)
                SetColumnValue(Columns.DecretoLei, value)
            End Set
        End Property

        Public Shared ReadOnly Property DecretoLeiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DecretoLei")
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
        ''' The constants here, the AddColumn names in Schema and the literals in the *Column
        ''' getters must all agree.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Curso As String = "Pk_Curso"
            Public Const Codigo_Interno As String = "Codigo_Interno"
            Public Const DecretoLei As String = "DecretoLei"
            Public Const Nome As String = "Nome"
        End Class

    End Class

End Namespace
