' Record class of the table EncarregadoEducacao (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class EncarregadoEducacao
        Inherits ActiveRecord(Of EncarregadoEducacao)

        ''' <summary>
        ''' Lazily filled cache of the EncarregadoEducacao table description, shared by every
        ''' instance.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' New objects are flagged with MarkNew, so their first save inserts a row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills the object from the row whose Pk_EncarregadoEducacao equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Column-and-value lookup. columnName should be a Columns constant so it matches the
        ''' registered name exactly.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' First access builds the four-column description, and later accesses return the
                ' cached one.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("EncarregadoEducacao", "Profissional")
                    ' The key column is the only one given the two extra True arguments.
                    t.AddColumn("Pk_EncarregadoEducacao", DbType.Int32, True, True)
                    ' Both Fk_ columns are registered as Int32 without the key flags, so they are
                    ' ordinary data columns to this class.
                    t.AddColumn("Fk_FormacaoProfissional", DbType.Int32)
                    ' Like Fk_FormacaoProfissional, this is exposed as a non-nullable Integer with
                    ' no companion HasValue property.
                    t.AddColumn("Fk_SituacaoEmprego", DbType.Int32)
                    t.AddColumn("Nome", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Routes ActiveRecord to the shared cached Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_EncarregadoEducacao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EncarregadoEducacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EncarregadoEducacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EncarregadoEducacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_EncarregadoEducacao")
            End Get
        End Property

        ''' <summary>
        ''' Reading or setting this value only touches this record's own column. No linked record is
        ''' loaded.
        ''' </summary>
        Public Property Fk_FormacaoProfissional As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_FormacaoProfissional)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_FormacaoProfissional, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_FormacaoProfissionalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_FormacaoProfissional")
            End Get
        End Property

        ''' <summary>
        ''' Stored and read by name through Columns.Fk_SituacaoEmprego, the same as every other
        ''' accessor here.
        ''' </summary>
        Public Property Fk_SituacaoEmprego As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_SituacaoEmprego)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_SituacaoEmprego, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_SituacaoEmpregoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_SituacaoEmprego")
            End Get
        End Property

        ''' <summary>
        ''' Nome is the table's single text column, passed through unchanged.
        ''' </summary>
        Public Property Nome As String
            Get
                Return GetColumnValue(Of String)(Columns.Nome)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Nome, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Nome")
            End Get
        End Property

        ''' <summary>
        ''' Name constants used by every accessor above. Keep them identical to the AddColumn names
        ''' and the literals in the ...Column properties.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EncarregadoEducacao As String = "Pk_EncarregadoEducacao"
            Public Const Fk_FormacaoProfissional As String = "Fk_FormacaoProfissional"
            Public Const Fk_SituacaoEmprego As String = "Fk_SituacaoEmprego"
            Public Const Nome As String = "Nome"
        End Class

    End Class

End Namespace
