' Record class of the table CalendarioEpocaRecuperacao (a make-up exam of a season: date, hour, room and
' teacher in charge), with the table's columns that the program uses.
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class CalendarioEpocaRecuperacao
        Inherits ActiveRecord(Of CalendarioEpocaRecuperacao)

        ''' <summary>
        ''' Holds the table description once Schema has built it; every instance shares it.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' MarkNew marks the empty record as new, so a save inserts it as a fresh row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads by the key column Pk_CalendarioEpocaRecuperacao. Unlike the other record classes
        ''' in this folder, this class has only these two constructors.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Built lazily on first use, then returned from the shared cache.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("CalendarioEpocaRecuperacao", "Profissional")
                    ' The key column is the only one flagged with the extra True arguments. The
                    ' remaining four columns are plain.
                    t.AddColumn("Pk_CalendarioEpocaRecuperacao", DbType.Int32, True, True)
                    t.AddColumn("DataProva", DbType.DateTime)
                    t.AddColumn("HoraProva", DbType.String)
                    t.AddColumn("SalaProva", DbType.String)
                    t.AddColumn("Fk_Professor", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' DataProva comes back as a VB Date, which cannot be empty. Use DataProvaHasValue before
        ''' trusting the result.
        ''' </summary>
        Public Property DataProva As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataProva)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataProva, value)
            End Set
        End Property

        ''' <summary>
        ''' Lets callers see whether DataProva holds a value, rather than relying on the Date
        ''' getter's result.
        ''' </summary>
        Public ReadOnly Property DataProvaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.DataProva)
            End Get
        End Property

        ''' <summary>
        ''' HoraProva is held as a String, not a time type, so no format is enforced.
        ''' </summary>
        Public Property HoraProva As String
            Get
                Return GetColumnValue(Of String)(Columns.HoraProva)
            End Get
            Set(value As String)
                SetColumnValue(Columns.HoraProva, value)
            End Set
        End Property

        Public Property SalaProva As String
            Get
                Return GetColumnValue(Of String)(Columns.SalaProva)
            End Get
            Set(value As String)
                SetColumnValue(Columns.SalaProva, value)
            End Set
        End Property

        ''' <summary>
        ''' Fk_Professor is an Integer link value. Because Integer cannot be empty,
        ''' Fk_ProfessorHasValue is the way to tell "no teacher set" apart from 0.
        ''' </summary>
        Public Property Fk_Professor As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Professor)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Professor, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports whether Fk_Professor is filled in for this row.
        ''' </summary>
        Public ReadOnly Property Fk_ProfessorHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Professor)
            End Get
        End Property

        ''' <summary>
        ''' Lookup keys for the property accessors. Each must equal the matching AddColumn name;
        ''' Pk_CalendarioEpocaRecuperacao is also the key column LoadByKey uses.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_CalendarioEpocaRecuperacao As String = "Pk_CalendarioEpocaRecuperacao"
            Public Const DataProva As String = "DataProva"
            Public Const HoraProva As String = "HoraProva"
            Public Const SalaProva As String = "SalaProva"
            Public Const Fk_Professor As String = "Fk_Professor"
        End Class

    End Class

End Namespace
