' Record class of the table Turma (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class Turma
        Inherits ActiveRecord(Of Turma)

        ''' <summary>
        ''' Shared by all Turma instances. It holds the table description once Schema has been read
        ''' for the first time.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' The parameterless constructor flags the record as new in the base class, so a save
            ' inserts a fresh Turma row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' LoadByKey fills this record from the row whose Pk_Turma equals keyID.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads the row matching columnName = columnValue through the base class, for example
            ' New(Columns.Designacao, text). The name must be one registered in Schema.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The first read builds the column list and stores it in _schema. Later reads,
                ' from instances or from the static *Column properties, reuse it.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Turma", "Profissional")
                    ' Pk_Turma is the only column registered with the two extra True flags. All
                    ' the rest, including the three Fk_ columns, get only a name and a DbType.
                    t.AddColumn("Pk_Turma", DbType.Int32, True, True)
                    t.AddColumn("AnoLectivo", DbType.Int32)
                    t.AddColumn("Designacao", DbType.String)
                    t.AddColumn("Fk_Ano", DbType.Int32)
                    t.AddColumn("Fk_ProfessorDirectorCurso", DbType.Int32)
                    t.AddColumn("Fk_ProfessorDirectorTurma", DbType.Int32)
                    t.AddColumn("NumeroOfertaCurso", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' Hands the base class the cached Schema, so saves and loads work against exactly the
            ' columns listed there.
            Return Schema
        End Function

        Public Property Pk_Turma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Turma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Turma, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_TurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Turma")
            End Get
        End Property

        ''' <summary>
        ''' AnoLectivo has no HasValue companion. Callers can test the integer itself but cannot ask
        ''' whether the column holds a value.
        ''' </summary>
        Public Property AnoLectivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.AnoLectivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.AnoLectivo, value)
            End Set
        End Property

        Public Shared ReadOnly Property AnoLectivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AnoLectivo")
            End Get
        End Property

        Public Property Designacao As String
            Get
                Return GetColumnValue(Of String)(Columns.Designacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Designacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property DesignacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Designacao")
            End Get
        End Property

        ''' <summary>
        ''' Fk_Ano has no HasValue property, unlike the two director columns below. Only the Integer
        ''' returned by the getter is available.
        ''' </summary>
        Public Property Fk_Ano As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Ano)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Ano, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_AnoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Ano")
            End Get
        End Property

        ''' <summary>
        ''' The getter returns a plain Integer, which cannot be Nothing. Use
        ''' Fk_ProfessorDirectorCursoHasValue to learn whether the column actually holds a value.
        ''' </summary>
        Public Property Fk_ProfessorDirectorCurso As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ProfessorDirectorCurso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ProfessorDirectorCurso, value)
            End Set
        End Property

        ''' <summary>
        ''' Forwards to the base class's HasColumnValue for this column. It is one of the two
        ''' presence checks Turma offers.
        ''' </summary>
        Public ReadOnly Property Fk_ProfessorDirectorCursoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_ProfessorDirectorCurso)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProfessorDirectorCursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ProfessorDirectorCurso")
            End Get
        End Property

        ''' <summary>
        ''' Works like Fk_ProfessorDirectorCurso: the Integer getter cannot express a missing value,
        ''' so pair it with the HasValue property that follows.
        ''' </summary>
        Public Property Fk_ProfessorDirectorTurma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ProfessorDirectorTurma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ProfessorDirectorTurma, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports, through HasColumnValue, whether Fk_ProfessorDirectorTurma holds a value. Check
        ''' it before treating the Integer getter's result as meaningful.
        ''' </summary>
        Public ReadOnly Property Fk_ProfessorDirectorTurmaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_ProfessorDirectorTurma)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProfessorDirectorTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ProfessorDirectorTurma")
            End Get
        End Property

        ''' <summary>
        ''' NumeroOfertaCurso is read and written as a plain Integer with no presence check.
        ''' </summary>
        Public Property NumeroOfertaCurso As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroOfertaCurso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroOfertaCurso, value)
            End Set
        End Property

        ''' <summary>
        ''' The lookup uses a literal name rather than Columns.NumeroOfertaCurso, so both must
        ''' change together.
        ''' </summary>
        Public Shared ReadOnly Property NumeroOfertaCursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroOfertaCurso")
            End Get
        End Property

        ''' <summary>
        ''' Column-name constants used by every getter and setter in Turma. Each must match its
        ''' AddColumn string exactly.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Turma As String = "Pk_Turma"
            Public Const AnoLectivo As String = "AnoLectivo"
            Public Const Designacao As String = "Designacao"
            Public Const Fk_Ano As String = "Fk_Ano"
            Public Const Fk_ProfessorDirectorCurso As String = "Fk_ProfessorDirectorCurso"
            Public Const Fk_ProfessorDirectorTurma As String = "Fk_ProfessorDirectorTurma"
            Public Const NumeroOfertaCurso As String = "NumeroOfertaCurso"
        End Class

    End Class

End Namespace
