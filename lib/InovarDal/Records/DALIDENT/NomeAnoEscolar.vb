' Record class of the table NomeAnoEscolar (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class NomeAnoEscolar
        Inherits ActiveRecord(Of NomeAnoEscolar)

        ''' <summary>
        ''' Built on the first Schema read and shared by all NomeAnoEscolar instances.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Gives an unsaved record; because MarkNew flags it as new, a later save inserts it.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_NomeAnoEscolar equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by one column and value pair. For example, (Columns.Fk_NivelEnsino, 2) loads a row
        ''' whose Fk_NivelEnsino is 2. If several rows match, this object still holds just one of
        ''' them.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Five columns are declared once. Only Pk_NomeAnoEscolar gets the two True flags;
                ' the others are plain String or Int32 columns.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("NomeAnoEscolar", "Identificacao")
                    t.AddColumn("Pk_NomeAnoEscolar", DbType.Int32, True, True)
                    t.AddColumn("Designacao", DbType.String)
                    t.AddColumn("Fk_NivelEnsino", DbType.Int32)
                    t.AddColumn("NomeAbreviadoParaTurma", DbType.String)
                    t.AddColumn("NomeExtensoParaTurma", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' ActiveRecord takes the table layout from here for both loads and saves, so the override
        ''' must return the cached Schema.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_NomeAnoEscolar As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_NomeAnoEscolar)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_NomeAnoEscolar, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_NomeAnoEscolarColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_NomeAnoEscolar")
            End Get
        End Property

        ''' <summary>
        ''' The getter returns whatever value the record holds, with no trimming or default applied
        ''' in this class.
        ''' </summary>
        Public Property Designacao As String
            Get
                Return GetColumnValue(Of String)(Columns.Designacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Designacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property DesignacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Designacao")
            End Get
        End Property

        Public Property Fk_NivelEnsino As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_NivelEnsino)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_NivelEnsino, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_NivelEnsinoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_NivelEnsino")
            End Get
        End Property

        ''' <summary>
        ''' The short name is a separate column from NomeExtensoParaTurma. Setting one leaves the
        ''' other unchanged, so a change to both needs both setters.
        ''' </summary>
        Public Property NomeAbreviadoParaTurma As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeAbreviadoParaTurma)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeAbreviadoParaTurma, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeAbreviadoParaTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeAbreviadoParaTurma")
            End Get
        End Property

        ''' <summary>
        ''' The long name is stored independently of Designacao and NomeAbreviadoParaTurma; no
        ''' setter here copies a value from one to another.
        ''' </summary>
        Public Property NomeExtensoParaTurma As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeExtensoParaTurma)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeExtensoParaTurma, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeExtensoParaTurmaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeExtensoParaTurma")
            End Get
        End Property

        ''' <summary>
        ''' These column name strings are shared by the getters, the setters and callers. They must
        ''' equal the names passed to AddColumn and GetColumn in this class.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_NomeAnoEscolar As String = "Pk_NomeAnoEscolar"
            Public Const Designacao As String = "Designacao"
            Public Const Fk_NivelEnsino As String = "Fk_NivelEnsino"
            Public Const NomeAbreviadoParaTurma As String = "NomeAbreviadoParaTurma"
            Public Const NomeExtensoParaTurma As String = "NomeExtensoParaTurma"
        End Class

    End Class

End Namespace
