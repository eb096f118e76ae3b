' Record class of the table LinhaMatriculaModulo (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class LinhaMatriculaModulo
        Inherits ActiveRecord(Of LinhaMatriculaModulo)

        ''' <summary>
        ''' Filled lazily by Schema and reused by every LinhaMatriculaModulo instance.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A new record is marked new, so saving it inserts rather than updates.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' keyID is matched against Pk_LinhaMatriculaModulo, the only column added with the extra
        ''' True, True arguments.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The five columns are added once, on first access; adding a column later means
                ' adding it here, in Columns, and as a typed property.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("LinhaMatriculaModulo", "Profissional")
                    t.AddColumn("Pk_LinhaMatriculaModulo", DbType.Int32, True, True)
                    ' Declared as DateTime and exposed below as a Date property.
                    t.AddColumn("DataSituacaoModulo", DbType.DateTime)
                    t.AddColumn("Fk_DistribuicaoModulo", DbType.Int32)
                    ' Holds an Int32 of the same type as LinhaMatricula.Pk_LinhaMatricula, as
                    ' LinhaMatriculaFaltum.Fk_LinhaMatricula does.
                    t.AddColumn("Fk_LinhaMatricula", DbType.Int32)
                    t.AddColumn("Fk_SituacaoModulo", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Lets base class operations on an instance use the single shared description.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_LinhaMatriculaModulo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaModulo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_LinhaMatriculaModulo, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_LinhaMatriculaModuloColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_LinhaMatriculaModulo")
            End Get
        End Property

        Public Property DataSituacaoModulo As Date
            Get
                ' Reads the value typed as Date through the base class, keyed by the Columns
                ' constant rather than a literal.
                Return GetColumnValue(Of Date)(Columns.DataSituacaoModulo)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataSituacaoModulo, value)
            End Set
        End Property

        Public Shared ReadOnly Property DataSituacaoModuloColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataSituacaoModulo")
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
        ''' Like the other Int32 columns here, this has no HasValue companion, unlike several
        ''' columns in Matricula.
        ''' </summary>
        Public Property Fk_LinhaMatricula As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_LinhaMatricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_LinhaMatricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_LinhaMatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_LinhaMatricula")
            End Get
        End Property

        Public Property Fk_SituacaoModulo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_SituacaoModulo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_SituacaoModulo, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_SituacaoModuloColumn As TableSchema.TableColumn
            Get
                ' A literal duplicate of Columns.Fk_SituacaoModulo; keep the two in step when
                ' renaming.
                Return Schema.GetColumn("Fk_SituacaoModulo")
            End Get
        End Property

        ''' <summary>
        ''' Names used by the typed accessors; each must equal an AddColumn name in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_LinhaMatriculaModulo As String = "Pk_LinhaMatriculaModulo"
            Public Const DataSituacaoModulo As String = "DataSituacaoModulo"
            Public Const Fk_DistribuicaoModulo As String = "Fk_DistribuicaoModulo"
            Public Const Fk_LinhaMatricula As String = "Fk_LinhaMatricula"
            Public Const Fk_SituacaoModulo As String = "Fk_SituacaoModulo"
        End Class

    End Class

End Namespace
