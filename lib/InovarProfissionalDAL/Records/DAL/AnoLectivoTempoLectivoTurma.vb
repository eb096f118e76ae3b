' Record class of the table AnoLectivoTempoLectivoTurma (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class AnoLectivoTempoLectivoTurma
        Inherits ActiveRecord(Of AnoLectivoTempoLectivoTurma)

        ''' <summary>
        ''' Caches the table description shared by all instances. It is filled on the first read of
        ''' Schema.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' MarkNew makes a later save insert a new row instead of updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads by the key column Pk_AnoLectivoTempoLectivoTurma, the only one added with the two
        ''' extra True flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Matches any single column. For example, Columns.Pk_AnoLectivoTempoLectivo with 7 loads a
        ''' row whose Pk_AnoLectivoTempoLectivo equals 7.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("AnoLectivoTempoLectivoTurma", "Profissional")
                    ' The key column is described first and is the only one given the extra flags.
                    t.AddColumn("Pk_AnoLectivoTempoLectivoTurma", DbType.Int32, True, True)
                    ' Despite its Pk_ prefix, this column is added like any ordinary Int32 column,
                    ' without the flags the key column gets. Key loading therefore does not use
                    ' it.
                    t.AddColumn("Pk_AnoLectivoTempoLectivo", DbType.Int32)
                    t.AddColumn("Tempo", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_AnoLectivoTempoLectivoTurma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivoTempoLectivoTurma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_AnoLectivoTempoLectivoTurma, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_AnoLectivoTempoLectivoTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_AnoLectivoTempoLectivoTurma")
            End Get
        End Property

        ''' <summary>
        ''' This property reads and writes the ordinary Pk_AnoLectivoTempoLectivo column. It does
        ''' not touch the record's own key, which is Pk_AnoLectivoTempoLectivoTurma.
        ''' </summary>
        Public Property Pk_AnoLectivoTempoLectivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivoTempoLectivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_AnoLectivoTempoLectivo, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_AnoLectivoTempoLectivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_AnoLectivoTempoLectivo")
            End Get
        End Property

        ''' <summary>
        ''' Tempo is a String column, stored and returned as text with no parsing or format checks.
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
        ''' Constants used as lookup keys by the properties. Each must equal a name given to
        ''' AddColumn in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_AnoLectivoTempoLectivoTurma As String = "Pk_AnoLectivoTempoLectivoTurma"
            Public Const Pk_AnoLectivoTempoLectivo As String = "Pk_AnoLectivoTempoLectivo"
            Public Const Tempo As String = "Tempo"
        End Class

    End Class

End Namespace
