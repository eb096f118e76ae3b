' Record class of the table ProfessorSumario (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class ProfessorSumario
        Inherits ActiveRecord(Of ProfessorSumario)

        ''' <summary>
        ''' Holds the cached ProfessorSumario description, shared by every instance and built on the
        ''' first Schema read.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates a blank record marked as new, so its first save inserts a row rather than
        ''' updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row with this Pk_ProfessorSumario. For example, keyID 120 reads row 120.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by one column. For example, Columns.Fk_Turma with 4 finds a row with
        ''' Fk_Turma = 4, and Columns.DataSumario with a Date matches on the date column.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The eight-column description is created only once. Each record ties a date and a
                ' start and end time to four integer foreign keys.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("ProfessorSumario", "Profissional")
                    ' The key column is the only one passed the two extra True arguments.
                    t.AddColumn("Pk_ProfessorSumario", DbType.Int32, True, True)
                    ' DataSumario is the only DateTime column, and its property below is typed
                    ' Date.
                    t.AddColumn("DataSumario", DbType.DateTime)
                    t.AddColumn("Fk_DistribuicaoModulo", DbType.Int32)
                    t.AddColumn("Fk_OfertaTurno", DbType.Int32)
                    t.AddColumn("Fk_TempoLectivo", DbType.Int32)
                    t.AddColumn("Fk_Turma", DbType.Int32)
                    ' HoraFim and HoraInicio are stored as DbType.String, not as times. Any time
                    ' arithmetic needs the text converted first.
                    t.AddColumn("HoraFim", DbType.String)
                    t.AddColumn("HoraInicio", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The base class reads the table mapping through this override and receives the cached
        ''' Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_ProfessorSumario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSumario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ProfessorSumario, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ProfessorSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_ProfessorSumario")
            End Get
        End Property

        ''' <summary>
        ''' Converts the stored column value to Date by the name in Columns.DataSumario. The setter
        ''' stores a Date that a later save writes to the DateTime column.
        ''' </summary>
        Public Property DataSumario As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataSumario)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataSumario, value)
            End Set
        End Property

        Public Shared ReadOnly Property DataSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataSumario")
            End Get
        End Property

        Public Property Fk_DistribuicaoModulo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_DistribuicaoModulo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_DistribuicaoModulo, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_DistribuicaoModuloColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_DistribuicaoModulo")
            End Get
        End Property

        ''' <summary>
        ''' Fk_OfertaTurno holds an OfertaTurno key, matching the Int32 type of Pk_OfertaTurno in
        ''' that table.
        ''' </summary>
        Public Property Fk_OfertaTurno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_OfertaTurno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_OfertaTurno, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_OfertaTurnoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_OfertaTurno")
            End Get
        End Property

        Public Property Fk_TempoLectivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_TempoLectivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_TempoLectivo, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_TempoLectivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_TempoLectivo")
            End Get
        End Property

        ''' <summary>
        ''' Fk_Turma is read and written as Integer, like the Fk_Turma columns of the enrolment and
        ''' offer tables.
        ''' </summary>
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
        ''' The value is returned as the raw text stored in the column, with no parsing into a time.
        ''' </summary>
        Public Property HoraFim As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraFim)
            End Get
            Set(value As String)
                SetColumnValue(Columns.HoraFim, value)
            End Set
        End Property

        Public Shared ReadOnly Property HoraFimColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("HoraFim")
            End Get
        End Property

        ''' <summary>
        ''' HoraInicio is handled as text, the same as HoraFim. Comparing the two as strings orders
        ''' them by characters, not by clock time.
        ''' </summary>
        Public Property HoraInicio As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraInicio)
            End Get
            Set(value As String)
                SetColumnValue(Columns.HoraInicio, value)
            End Set
        End Property

        Public Shared ReadOnly Property HoraInicioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("HoraInicio")
            End Get
        End Property

        ''' <summary>
        ''' These eight names must match the AddColumn calls and the GetColumn literals one for one,
        ''' or an accessor or column lookup will miss its column.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_ProfessorSumario As String = "Pk_ProfessorSumario"
            Public Const DataSumario As String = "DataSumario"
            Public Const Fk_DistribuicaoModulo As String = "Fk_DistribuicaoModulo"
            Public Const Fk_OfertaTurno As String = "Fk_OfertaTurno"
            Public Const Fk_TempoLectivo As String = "Fk_TempoLectivo"
            Public Const Fk_Turma As String = "Fk_Turma"
            Public Const HoraFim As String = "HoraFim"
            Public Const HoraInicio As String = "HoraInicio"
        End Class

    End Class

End Namespace
