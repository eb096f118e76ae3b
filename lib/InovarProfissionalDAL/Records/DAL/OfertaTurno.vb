' Record class of the table OfertaTurno (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class OfertaTurno
        Inherits ActiveRecord(Of OfertaTurno)

        ''' <summary>
        ''' Holds the shared, lazily built description of the two-column OfertaTurno table.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates a record marked as new, so a later save inserts it.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_OfertaTurno equals keyID. For example, keyID 2 reads row 2.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where the named column equals the value. For example, Fk_OfertaCurricular
        ''' with 15 matches on that key.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The description is built once; later reads of Schema return the cached object.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("OfertaTurno", "Profissional")
                    ' The key column is the only one given the two extra True flags.
                    t.AddColumn("Pk_OfertaTurno", DbType.Int32, True, True)
                    t.AddColumn("Fk_OfertaCurricular", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The base class calls this for the table mapping and gets the shared instance.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_OfertaTurno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_OfertaTurno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_OfertaTurno, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_OfertaTurnoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_OfertaTurno")
            End Get
        End Property

        Public Property Fk_OfertaCurricular As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_OfertaCurricular)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_OfertaCurricular, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_OfertaCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_OfertaCurricular")
            End Get
        End Property

        ''' <summary>
        ''' These constants are used by the accessors and must match the AddColumn names.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_OfertaTurno As String = "Pk_OfertaTurno"
            Public Const Fk_OfertaCurricular As String = "Fk_OfertaCurricular"
        End Class

    End Class

End Namespace
