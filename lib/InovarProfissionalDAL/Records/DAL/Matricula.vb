' Record class of the table Matricula (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class Matricula
        Inherits ActiveRecord(Of Matricula)

        ''' <summary>
        ''' Shared cache, built by Schema on first read and then returned to every Matricula
        ''' instance and *Column lookup.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Marks the empty record as new, so the base class inserts it on save.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' keyID is matched against Pk_Matricula, the column added with the extra True, True
        ''' arguments.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by one column's value; pass a Columns constant as columnName so it matches a
        ''' declared column.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' All nine columns are added only on first access, so a column missing here cannot
                ' be read or written through this class.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Matricula", "Profissional")
                    t.AddColumn("Pk_Matricula", DbType.Int32, True, True)
                    t.AddColumn("AlunoComNEE", DbType.Boolean)
                    t.AddColumn("DataInicioContrato", DbType.DateTime)
                    ' The only String column in this record; its property below is typed String
                    ' and has a HasValue companion.
                    t.AddColumn("EncarregadoEducacao", DbType.String)
                    ' Declared as Int32 in the schema, yet the EscalaoAse property below is typed
                    ' Object and reads the value untyped.
                    t.AddColumn("EscalaoAse", DbType.Int32)
                    t.AddColumn("Fk_Aluno", DbType.Int32)
                    t.AddColumn("NumeroOrdemTurma", DbType.Int32)
                    t.AddColumn("TemComputador", DbType.Boolean)
                    t.AddColumn("TemInternet", DbType.Boolean)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Returns the shared description, so instance operations use the same columns as the
        ''' static Schema property.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Matricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Matricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Matricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_MatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Matricula")
            End Get
        End Property

        ''' <summary>
        ''' The getter converts the stored value to Boolean through the base class;
        ''' AlunoComNEEHasValue is the separate way to ask whether a value is present.
        ''' </summary>
        Public Property AlunoComNEE As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.AlunoComNEE)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.AlunoComNEE, value)
            End Set
        End Property

        ''' <summary>
        ''' Delegates to the base class for this one column, so callers can check presence before
        ''' relying on the typed getter.
        ''' </summary>
        Public ReadOnly Property AlunoComNEEHasValue As Boolean
            Get
                Return HasColumnValue(Columns.AlunoComNEE)
            End Get
        End Property

        Public Shared ReadOnly Property AlunoComNEEColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AlunoComNEE")
            End Get
        End Property

        Public Property DataInicioContrato As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataInicioContrato)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataInicioContrato, value)
            End Set
        End Property

        ''' <summary>
        ''' Presence check for DataInicioContrato, kept apart from the Date-typed getter above.
        ''' </summary>
        Public ReadOnly Property DataInicioContratoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.DataInicioContrato)
            End Get
        End Property

        Public Shared ReadOnly Property DataInicioContratoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataInicioContrato")
            End Get
        End Property

        Public Property EncarregadoEducacao As String
            Get
                Return GetColumnValue(Of String)(Columns.EncarregadoEducacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.EncarregadoEducacao, value)
            End Set
        End Property

        Public ReadOnly Property EncarregadoEducacaoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.EncarregadoEducacao)
            End Get
        End Property

        Public Shared ReadOnly Property EncarregadoEducacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EncarregadoEducacao")
            End Get
        End Property

        ''' <summary>
        ''' Unlike the other columns, this uses the untyped GetColumnValue, so callers get the
        ''' stored object and must convert it themselves; it also has no HasValue companion.
        ''' </summary>
        Public Property EscalaoAse As Object
            Get
                Return GetColumnValue(Columns.EscalaoAse)
            End Get
            Set(value As Object)
                SetColumnValue(Columns.EscalaoAse, value)
            End Set
        End Property

        Public Shared ReadOnly Property EscalaoAseColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EscalaoAse")
            End Get
        End Property

        ''' <summary>
        ''' Fk_Aluno, like Pk_Matricula, has no HasValue property, while NumeroOrdemTurma, the other
        ''' non-key Int32, does.
        ''' </summary>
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

        Public Property NumeroOrdemTurma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroOrdemTurma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroOrdemTurma, value)
            End Set
        End Property

        ''' <summary>
        ''' Presence check for NumeroOrdemTurma, useful before trusting the Integer returned by the
        ''' getter above.
        ''' </summary>
        Public ReadOnly Property NumeroOrdemTurmaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.NumeroOrdemTurma)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroOrdemTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroOrdemTurma")
            End Get
        End Property

        Public Property TemComputador As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.TemComputador)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.TemComputador, value)
            End Set
        End Property

        Public ReadOnly Property TemComputadorHasValue As Boolean
            Get
                Return HasColumnValue(Columns.TemComputador)
            End Get
        End Property

        Public Shared ReadOnly Property TemComputadorColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TemComputador")
            End Get
        End Property

        Public Property TemInternet As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.TemInternet)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.TemInternet, value)
            End Set
        End Property

        ''' <summary>
        ''' Same presence pattern as the other Boolean columns, TemComputador and AlunoComNEE.
        ''' </summary>
        Public ReadOnly Property TemInternetHasValue As Boolean
            Get
                Return HasColumnValue(Columns.TemInternet)
            End Get
        End Property

        Public Shared ReadOnly Property TemInternetColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TemInternet")
            End Get
        End Property

        ''' <summary>
        ''' Each constant must match the AddColumn name in Schema and the literal in the matching
        ''' *Column property; all three must change together when a column is renamed.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Matricula As String = "Pk_Matricula"
            Public Const AlunoComNEE As String = "AlunoComNEE"
            Public Const DataInicioContrato As String = "DataInicioContrato"
            Public Const EncarregadoEducacao As String = "EncarregadoEducacao"
            Public Const EscalaoAse As String = "EscalaoAse"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const NumeroOrdemTurma As String = "NumeroOrdemTurma"
            Public Const TemComputador As String = "TemComputador"
            Public Const TemInternet As String = "TemInternet"
        End Class

    End Class

End Namespace
