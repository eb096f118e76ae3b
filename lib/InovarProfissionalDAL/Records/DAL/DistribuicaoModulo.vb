' Record class of the table DistribuicaoModulo (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class DistribuicaoModulo
        Inherits ActiveRecord(Of DistribuicaoModulo)

        ''' <summary>
        ''' Shared, lazily built table description. One copy serves every DistribuicaoModulo object.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A record created with no arguments is marked new, so saving it inserts.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads by primary key. The key is Pk_DistribuicaoModulo, since that is the column added
        ''' with the key flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' General lookup by one column. Use a Columns constant for columnName to avoid a spelling
        ''' mismatch with Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The three columns are registered once, on the first access. After that the
                ' cached table is returned.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("DistribuicaoModulo", "Profissional")
                    ' The extra True pair marks this as the column LoadByKey works against.
                    ' Fk_ModuloCurricular and Fk_OfertaCurricular are added without it.
                    t.AddColumn("Pk_DistribuicaoModulo", DbType.Int32, True, True)
                    t.AddColumn("Fk_ModuloCurricular", DbType.Int32)
                    t.AddColumn("Fk_OfertaCurricular", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The override simply forwards to Schema, so instance code and shared code see one table
        ''' object.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_DistribuicaoModulo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_DistribuicaoModulo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_DistribuicaoModulo, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_DistribuicaoModuloColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_DistribuicaoModulo")
            End Get
        End Property

        ''' <summary>
        ''' Plain Integer holding the value of Fk_ModuloCurricular. Nothing related is fetched when
        ''' it is read or set.
        ''' </summary>
        Public Property Fk_ModuloCurricular As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ModuloCurricular)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ModuloCurricular, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ModuloCurricularColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ModuloCurricular")
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as Fk_ModuloCurricular: a plain Integer column stored and read by name.
        ''' </summary>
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
        ''' These constants are the single spelling of each column name used by the accessors. The
        ''' ...Column properties repeat the same names as literals, so both places must agree.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_DistribuicaoModulo As String = "Pk_DistribuicaoModulo"
            Public Const Fk_ModuloCurricular As String = "Fk_ModuloCurricular"
            Public Const Fk_OfertaCurricular As String = "Fk_OfertaCurricular"
        End Class

    End Class

End Namespace
