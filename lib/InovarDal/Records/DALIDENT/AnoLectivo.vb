' Record class of the table AnoLectivo (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class AnoLectivo
        Inherits ActiveRecord(Of AnoLectivo)

        ''' <summary>
        ''' Shared cache for the AnoLectivo table layout. It starts as Nothing and is set by the
        ''' first read of Schema, after which all instances and the shared column accessors use it.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Marks the object as new so the base ActiveRecord inserts it when saved; no column is
        ''' read from the database here.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_AnoLectivo equals keyID, the key column being the one flagged in
        ''' Schema.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by matching columnName against columnValue; pass a name from Columns so it
        ''' matches a column defined in Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' This block runs only while _schema is Nothing, so the fifteen columns are
                    ' registered once and reused by GetSchema and every Column property.
                    Dim t As New TableSchema.Table("AnoLectivo", "Identificacao")
                    ' The two True flags are passed for the key column alone; every other column
                    ' here is added with a name and a DbType only.
                    t.AddColumn("Pk_AnoLectivo", DbType.Int32, True, True)
                    t.AddColumn("Ano", DbType.Int32)
                    t.AddColumn("AnoLectivo", DbType.String)
                    t.AddColumn("BloquearNumOrdemTurma", DbType.Boolean)
                    t.AddColumn("DisponivelParaConsulta", DbType.Boolean)
                    ' The P1, P2 and P3 groups each add an end date, an intercalar end date and a
                    ' start date, in that order, for nine DateTime columns in all.
                    t.AddColumn("P1DataFim", DbType.DateTime)
                    t.AddColumn("P1DataFimIntercalar", DbType.DateTime)
                    t.AddColumn("P1DataInicio", DbType.DateTime)
                    t.AddColumn("P2DataFim", DbType.DateTime)
                    t.AddColumn("P2DataFimIntercalar", DbType.DateTime)
                    t.AddColumn("P2DataInicio", DbType.DateTime)
                    t.AddColumn("P3DataFim", DbType.DateTime)
                    t.AddColumn("P3DataFimIntercalar", DbType.DateTime)
                    t.AddColumn("P3DataInicio", DbType.DateTime)
                    ' Stored as Int32 and read back through the Integer property PeriodoActivo, so
                    ' any stored value must fit the Int32 range.
                    t.AddColumn("PeriodoActivo", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Overriding GetSchema hands the base class the same cached table that Schema returns, so
        ''' loading, saving and column lookups in ActiveRecord use these definitions.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_AnoLectivo As Integer
            Get
                ' Reads the value held for the column named by Columns.Pk_AnoLectivo and returns
                ' it typed as Integer.
                Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_AnoLectivo, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_AnoLectivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_AnoLectivo")
            End Get
        End Property

        ''' <summary>
        ''' Ano has no HasValue companion, unlike the date columns, so the Integer getter is the
        ''' only way this class exposes it.
        ''' </summary>
        Public Property Ano As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Ano)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Ano, value)
            End Set
        End Property

        Public Shared ReadOnly Property AnoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Ano")
            End Get
        End Property

        ''' <summary>
        ''' The property's name carries an X suffix, so it differs from the class name AnoLectivo.
        ''' Both getter and setter go through Columns.AnoLectivoX, whose value is the real column
        ''' name "AnoLectivo".
        ''' </summary>
        Public Property AnoLectivoX As String
            Get
                Return GetColumnValue(Of String)(Columns.AnoLectivoX)
            End Get
            Set(value As String)
                SetColumnValue(Columns.AnoLectivoX, value)
            End Set
        End Property

        Public Shared ReadOnly Property AnoLectivoXColumn As TableSchema.TableColumn
            Get
                ' Uses the literal column name "AnoLectivo" rather than the property name,
                ' matching the AddColumn call in Schema.
                Return Schema.GetColumn("AnoLectivo")
            End Get
        End Property

        ''' <summary>
        ''' Boolean columns are read and written as plain Boolean values through the same
        ''' GetColumnValue and SetColumnValue pair as every other column.
        ''' </summary>
        Public Property BloquearNumOrdemTurma As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.BloquearNumOrdemTurma)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.BloquearNumOrdemTurma, value)
            End Set
        End Property

        Public Shared ReadOnly Property BloquearNumOrdemTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("BloquearNumOrdemTurma")
            End Get
        End Property

        Public Property DisponivelParaConsulta As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.DisponivelParaConsulta)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.DisponivelParaConsulta, value)
            End Set
        End Property

        Public Shared ReadOnly Property DisponivelParaConsultaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DisponivelParaConsulta")
            End Get
        End Property

        ''' <summary>
        ''' Date is a value type and cannot hold Nothing as a database null, so check
        ''' P1DataFimHasValue before treating this value as a real date.
        ''' </summary>
        Public Property P1DataFim As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P1DataFim)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P1DataFim, value)
            End Set
        End Property

        ''' <summary>
        ''' Asks the base record whether the P1DataFim column holds a value; every date column in
        ''' this class has such a companion property.
        ''' </summary>
        Public ReadOnly Property P1DataFimHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P1DataFim)
            End Get
        End Property

        ''' <summary>
        ''' This Shared accessor goes through Schema, so reading it first builds the layout if no
        ''' instance has done so yet.
        ''' </summary>
        Public Shared ReadOnly Property P1DataFimColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P1DataFim")
            End Get
        End Property

        Public Property P1DataFimIntercalar As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P1DataFimIntercalar)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P1DataFimIntercalar, value)
            End Set
        End Property

        Public ReadOnly Property P1DataFimIntercalarHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P1DataFimIntercalar)
            End Get
        End Property

        Public Shared ReadOnly Property P1DataFimIntercalarColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P1DataFimIntercalar")
            End Get
        End Property

        Public Property P1DataInicio As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P1DataInicio)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P1DataInicio, value)
            End Set
        End Property

        Public ReadOnly Property P1DataInicioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P1DataInicio)
            End Get
        End Property

        Public Shared ReadOnly Property P1DataInicioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P1DataInicio")
            End Get
        End Property

        ''' <summary>
        ''' The P2 and P3 properties below follow the same get, set, HasValue and Column pattern as
        ''' the P1 group, each keyed by its own constant in Columns.
        ''' </summary>
        Public Property P2DataFim As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P2DataFim)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P2DataFim, value)
            End Set
        End Property

        Public ReadOnly Property P2DataFimHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P2DataFim)
            End Get
        End Property

        Public Shared ReadOnly Property P2DataFimColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P2DataFim")
            End Get
        End Property

        Public Property P2DataFimIntercalar As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P2DataFimIntercalar)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P2DataFimIntercalar, value)
            End Set
        End Property

        Public ReadOnly Property P2DataFimIntercalarHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P2DataFimIntercalar)
            End Get
        End Property

        Public Shared ReadOnly Property P2DataFimIntercalarColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P2DataFimIntercalar")
            End Get
        End Property

        ''' <summary>
        ''' Start dates, end dates and intercalar end dates are set independently; this class does
        ''' not compare them with each other.
        ''' </summary>
        Public Property P2DataInicio As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P2DataInicio)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P2DataInicio, value)
            End Set
        End Property

        Public ReadOnly Property P2DataInicioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P2DataInicio)
            End Get
        End Property

        Public Shared ReadOnly Property P2DataInicioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P2DataInicio")
            End Get
        End Property

        Public Property P3DataFim As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P3DataFim)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P3DataFim, value)
            End Set
        End Property

        Public ReadOnly Property P3DataFimHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P3DataFim)
            End Get
        End Property

        Public Shared ReadOnly Property P3DataFimColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P3DataFim")
            End Get
        End Property

        Public Property P3DataFimIntercalar As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P3DataFimIntercalar)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P3DataFimIntercalar, value)
            End Set
        End Property

        Public ReadOnly Property P3DataFimIntercalarHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P3DataFimIntercalar)
            End Get
        End Property

        Public Shared ReadOnly Property P3DataFimIntercalarColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P3DataFimIntercalar")
            End Get
        End Property

        Public Property P3DataInicio As Date
            Get
                Return GetColumnValue(Of Date)(Columns.P3DataInicio)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.P3DataInicio, value)
            End Set
        End Property

        Public ReadOnly Property P3DataInicioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.P3DataInicio)
            End Get
        End Property

        Public Shared ReadOnly Property P3DataInicioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("P3DataInicio")
            End Get
        End Property

        ''' <summary>
        ''' Like Ano, PeriodoActivo has no HasValue companion, so callers get only the Integer value
        ''' through this class.
        ''' </summary>
        Public Property PeriodoActivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.PeriodoActivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.PeriodoActivo, value)
            End Set
        End Property

        ''' <summary>
        ''' Shared column accessor for use in queries; like the others, it reads through Schema.
        ''' </summary>
        Public Shared ReadOnly Property PeriodoActivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PeriodoActivo")
            End Get
        End Property

        ''' <summary>
        ''' Each constant value must equal the name given to AddColumn in Schema. AnoLectivoX is the
        ''' one constant whose name differs from its value.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_AnoLectivo As String = "Pk_AnoLectivo"
            Public Const Ano As String = "Ano"
            Public Const AnoLectivoX As String = "AnoLectivo"
            Public Const BloquearNumOrdemTurma As String = "BloquearNumOrdemTurma"
            Public Const DisponivelParaConsulta As String = "DisponivelParaConsulta"
            Public Const P1DataFim As String = "P1DataFim"
            Public Const P1DataFimIntercalar As String = "P1DataFimIntercalar"
            Public Const P1DataInicio As String = "P1DataInicio"
            Public Const P2DataFim As String = "P2DataFim"
            Public Const P2DataFimIntercalar As String = "P2DataFimIntercalar"
            Public Const P2DataInicio As String = "P2DataInicio"
            Public Const P3DataFim As String = "P3DataFim"
            Public Const P3DataFimIntercalar As String = "P3DataFimIntercalar"
            Public Const P3DataInicio As String = "P3DataInicio"
            Public Const PeriodoActivo As String = "PeriodoActivo"
        End Class

    End Class

    <Serializable>
    Public Partial Class AnoLectivoCollection
        Inherits ActiveList(Of AnoLectivo, AnoLectivoCollection)
    End Class

End Namespace
