' Record class of the table TempoTipoFalta (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class TempoTipoFaltum
        Inherits ActiveRecord(Of TempoTipoFaltum)

        ''' <summary>
        ''' Cached once for the whole class. Schema fills it on first use, and GetSchema and the
        ''' static *Column lookups all read the same instance.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' A record built with no arguments is flagged new by the base class, so saving it
            ' inserts a TempoTipoFalta row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' Fills the record from the row whose Pk_TempoTipoFalta equals keyID, using the base
            ' class's LoadByKey.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads by a named column and value, such as New(Columns.Fk_TipoFalta, 3). The column
            ' name must be one of the names registered in Schema.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The class is named TempoTipoFaltum, but the table name registered here is
                    ' TempoTipoFalta. Queries go by this string, not by the class name.
                    Dim t As New TableSchema.Table("TempoTipoFalta", "Profissional")
                    ' Pk_TempoTipoFalta is the only column given the two extra True flags. The
                    ' three Fk_ columns after it are plain Int32 columns with no such flags.
                    t.AddColumn("Pk_TempoTipoFalta", DbType.Int32, True, True)
                    t.AddColumn("Fk_LinhaMatriculaFalta", DbType.Int32)
                    t.AddColumn("Fk_ProfessorSumario", DbType.Int32)
                    t.AddColumn("Fk_TipoFalta", DbType.Int32)
                    ' HoraInicio, HoraTermo and Tempo are registered as strings. Their string
                    ' properties hand back whatever text is stored, and nothing in this class
                    ' parses them as times or checks their format.
                    t.AddColumn("HoraInicio", DbType.String)
                    t.AddColumn("HoraTermo", DbType.String)
                    t.AddColumn("Tempo", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' Returns the lazily built shared Schema, so instance operations in the base class and
            ' the static *Column lookups agree on the same column list.
            Return Schema
        End Function

        Public Property Pk_TempoTipoFalta As Integer
            Get
                ' Reads go through the Columns constant into the base class's column values.
                ' SetColumnValue changes the record in memory only, until the base class saves it.
                Return GetColumnValue(Of Integer)(Columns.Pk_TempoTipoFalta)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_TempoTipoFalta, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_TempoTipoFaltaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_TempoTipoFalta")
            End Get
        End Property

        ''' <summary>
        ''' Unlike some integer columns in other record classes, none of the Fk_ integers here has a
        ''' HasValue companion. Callers get only the Integer the getter returns.
        ''' </summary>
        Public Property Fk_LinhaMatriculaFalta As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_LinhaMatriculaFalta)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_LinhaMatriculaFalta, value)
            End Set
        End Property

        ''' <summary>
        ''' Returns the TableColumn object from the shared Schema. Reading it triggers the lazy
        ''' build if no instance has done so yet.
        ''' </summary>
        Public Shared ReadOnly Property Fk_LinhaMatriculaFaltaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_LinhaMatriculaFalta")
            End Get
        End Property

        Public Property Fk_ProfessorSumario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ProfessorSumario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ProfessorSumario, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ProfessorSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ProfessorSumario")
            End Get
        End Property

        Public Property Fk_TipoFalta As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_TipoFalta)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_TipoFalta, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_TipoFaltaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_TipoFalta")
            End Get
        End Property

        ''' <summary>
        ''' The value is stored and returned as text. Comparing two HoraInicio values compares
        ''' strings, so any ordering depends on how the text was written.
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
        ''' Holds its text the same way as HoraInicio. The class does not enforce any relation
        ''' between the two values, such as HoraTermo coming after HoraInicio.
        ''' </summary>
        Public Property HoraTermo As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraTermo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.HoraTermo, value)
            End Set
        End Property

        Public Shared ReadOnly Property HoraTermoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("HoraTermo")
            End Get
        End Property

        ''' <summary>
        ''' Tempo is a free string column. Its getter and setter pass the text through unchanged.
        ''' </summary>
        Public Property Tempo As String
            Get
                Return GetColumnValue(Of String)(Columns.Tempo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Tempo, value)
            End Set
        End Property

        Public Shared ReadOnly Property TempoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Tempo")
            End Get
        End Property

        ''' <summary>
        ''' These names must stay identical to the AddColumn strings above. The getters, the setters
        ''' and LoadByParam callers all locate columns by these exact names.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_TempoTipoFalta As String = "Pk_TempoTipoFalta"
            Public Const Fk_LinhaMatriculaFalta As String = "Fk_LinhaMatriculaFalta"
            Public Const Fk_ProfessorSumario As String = "Fk_ProfessorSumario"
            Public Const Fk_TipoFalta As String = "Fk_TipoFalta"
            Public Const HoraInicio As String = "HoraInicio"
            Public Const HoraTermo As String = "HoraTermo"
            Public Const Tempo As String = "Tempo"
        End Class

    End Class

End Namespace
