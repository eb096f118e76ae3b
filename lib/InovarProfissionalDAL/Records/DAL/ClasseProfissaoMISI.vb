' Record class of the table ClasseProfissaoMISI (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class ClasseProfissaoMISI
        Inherits ActiveRecord(Of ClasseProfissaoMISI)

        ''' <summary>
        ''' A Shared cache of the table description, filled on the first read of Schema and then
        ''' reused by every instance.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' MarkNew flags the empty record so that a later save inserts it.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads by Pk_ClasseProfissaoMISI, the only column added with the two extra True flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by one column. For example, Columns.CodClasseProf with 3 loads a row whose
        ''' CodClasseProf equals 3, a common way to reach a row by its code rather than its key.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("ClasseProfissaoMISI", "Profissional")
                    ' The key column is described first and alone carries the extra flags.
                    t.AddColumn("Pk_ClasseProfissaoMISI", DbType.Int32, True, True)
                    ' The column name contains an underscore, Classe_Profissao, and the property
                    ' and constant keep that exact spelling.
                    t.AddColumn("Classe_Profissao", DbType.String)
                    t.AddColumn("CodClasseProf", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_ClasseProfissaoMISI As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_ClasseProfissaoMISI)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ClasseProfissaoMISI, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_ClasseProfissaoMISIColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_ClasseProfissaoMISI")
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes the Classe_Profissao text by its column-name key, with no checks on
        ''' content.
        ''' </summary>
        Public Property Classe_Profissao As String
            Get
                Return GetColumnValue(Of String)(Columns.Classe_Profissao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Classe_Profissao, value)
            End Set
        End Property

        Public Shared ReadOnly Property Classe_ProfissaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Classe_Profissao")
            End Get
        End Property

        ''' <summary>
        ''' CodClasseProf is an ordinary Int32 column, separate from the Pk_ClasseProfissaoMISI key.
        ''' Both are integers, so take care not to pass one where the other is expected.
        ''' </summary>
        Public Property CodClasseProf As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.CodClasseProf)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.CodClasseProf, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodClasseProfColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CodClasseProf")
            End Get
        End Property

        ''' <summary>
        ''' Each constant's value must match an AddColumn name exactly, because every property
        ''' lookup goes through these strings.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_ClasseProfissaoMISI As String = "Pk_ClasseProfissaoMISI"
            Public Const Classe_Profissao As String = "Classe_Profissao"
            Public Const CodClasseProf As String = "CodClasseProf"
        End Class

    End Class

End Namespace
