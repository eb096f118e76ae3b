' Record class of the table EncarregadoEducacao (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class EncarregadoEducacao
        Inherits ActiveRecord(Of EncarregadoEducacao)

        ''' <summary>
        ''' Shared table layout for EncarregadoEducacao, created on the first read of Schema and
        ''' then reused by every instance and every shared Column property.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A record built with no arguments is marked new, so saving it inserts a row instead of
        ''' updating one.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_EncarregadoEducacao equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row where columnName holds columnValue; use a constant from Columns so the name
        ''' matches Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' Runs only when no layout is cached yet. The sixteen AddColumn calls fix the
                    ' column names and DbTypes that the typed properties rely on.
                    Dim t As New TableSchema.Table("EncarregadoEducacao", "Identificacao")
                    ' Only the key column gets the two True flags; the rest are added with a name
                    ' and a DbType.
                    t.AddColumn("Pk_EncarregadoEducacao", DbType.Int32, True, True)
                    t.AddColumn("CodigoEnquadramento", DbType.String)
                    t.AddColumn("Email", DbType.String)
                    ' The seven Fk_ columns are Int32 values; this class stores them as plain
                    ' numbers and loads no related record for them.
                    t.AddColumn("Fk_CodigoPostal", DbType.Int32)
                    t.AddColumn("Fk_FormacaoProfissional", DbType.Int32)
                    t.AddColumn("Fk_Nacionalidade", DbType.Int32)
                    t.AddColumn("Fk_Naturalidade", DbType.Int32)
                    t.AddColumn("Fk_Profissao", DbType.Int32)
                    t.AddColumn("Fk_Provincia", DbType.Int32)
                    t.AddColumn("Fk_SituacaoEmprego", DbType.Int32)
                    ' Nif is an Int32, so it holds values up to 2,147,483,647. A nine-digit number
                    ' such as 123456789 fits; any value above that limit does not.
                    t.AddColumn("Nif", DbType.Int32)
                    t.AddColumn("Nome", DbType.String)
                    t.AddColumn("Residencia", DbType.String)
                    t.AddColumn("Telefone", DbType.String)
                    t.AddColumn("Telemovel", DbType.String)
                    ' Tipo is a plain Int32, and this class attaches no meaning to its values.
                    t.AddColumn("Tipo", DbType.Int32)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Returning the cached Schema here lets ActiveRecord load and save this record with the
        ''' column list defined above.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Integer getter and setter over the key column; both go through the name in
        ''' Columns.Pk_EncarregadoEducacao.
        ''' </summary>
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
        ''' String columns pass their text straight through. The setter stores the value as given,
        ''' with no trimming or validation in this class.
        ''' </summary>
        Public Property CodigoEnquadramento As String
            Get
                Return GetColumnValue(Of String)(Columns.CodigoEnquadramento)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodigoEnquadramento, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodigoEnquadramentoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CodigoEnquadramento")
            End Get
        End Property

        Public Property Email As String
            Get
                Return GetColumnValue(Of String)(Columns.Email)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Email, value)
            End Set
        End Property

        Public Shared ReadOnly Property EmailColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Email")
            End Get
        End Property

        ''' <summary>
        ''' Integer cannot hold Nothing, so Fk_CodigoPostalHasValue is the way to tell an empty
        ''' foreign key from a stored number.
        ''' </summary>
        Public Property Fk_CodigoPostal As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_CodigoPostal)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_CodigoPostal, value)
            End Set
        End Property

        ''' <summary>
        ''' Asks the base record whether the Fk_CodigoPostal column holds a value. Six of the seven
        ''' Fk_ columns have such a companion; Fk_SituacaoEmprego does not.
        ''' </summary>
        Public ReadOnly Property Fk_CodigoPostalHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_CodigoPostal)
            End Get
        End Property

        ''' <summary>
        ''' This Shared accessor reads through Schema, so it builds the layout on first use even if
        ''' no EncarregadoEducacao has been created.
        ''' </summary>
        Public Shared ReadOnly Property Fk_CodigoPostalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_CodigoPostal")
            End Get
        End Property

        Public Property Fk_FormacaoProfissional As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_FormacaoProfissional)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_FormacaoProfissional, value)
            End Set
        End Property

        Public ReadOnly Property Fk_FormacaoProfissionalHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_FormacaoProfissional)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_FormacaoProfissionalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_FormacaoProfissional")
            End Get
        End Property

        Public Property Fk_Nacionalidade As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Nacionalidade)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Nacionalidade, value)
            End Set
        End Property

        Public ReadOnly Property Fk_NacionalidadeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Nacionalidade)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_NacionalidadeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Nacionalidade")
            End Get
        End Property

        Public Property Fk_Naturalidade As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Naturalidade)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Naturalidade, value)
            End Set
        End Property

        Public ReadOnly Property Fk_NaturalidadeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Naturalidade)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_NaturalidadeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Naturalidade")
            End Get
        End Property

        Public Property Fk_Profissao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Profissao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Profissao, value)
            End Set
        End Property

        Public ReadOnly Property Fk_ProfissaoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Profissao)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProfissaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Profissao")
            End Get
        End Property

        Public Property Fk_Provincia As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Provincia)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Provincia, value)
            End Set
        End Property

        Public ReadOnly Property Fk_ProvinciaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Provincia)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ProvinciaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Provincia")
            End Get
        End Property

        ''' <summary>
        ''' Unlike the other Fk_ properties, this one has no HasValue companion, so the class offers
        ''' only the Integer value.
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
        ''' Nif and Tipo likewise have no HasValue companion, so an unset column cannot be told
        ''' apart from a stored number through this class.
        ''' </summary>
        Public Property Nif As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Nif)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Nif, value)
            End Set
        End Property

        Public Shared ReadOnly Property NifColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Nif")
            End Get
        End Property

        ''' <summary>
        ''' Nome, Residencia, Telefone and Telemovel are plain String columns, each read and written
        ''' by its own name.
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

        Public Property Residencia As String
            Get
                Return GetColumnValue(Of String)(Columns.Residencia)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Residencia, value)
            End Set
        End Property

        Public Shared ReadOnly Property ResidenciaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Residencia")
            End Get
        End Property

        ''' <summary>
        ''' Telefone and Telemovel are kept as strings, so leading zeros and symbols such as "+" are
        ''' stored as typed.
        ''' </summary>
        Public Property Telefone As String
            Get
                Return GetColumnValue(Of String)(Columns.Telefone)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Telefone, value)
            End Set
        End Property

        Public Shared ReadOnly Property TelefoneColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Telefone")
            End Get
        End Property

        Public Property Telemovel As String
            Get
                Return GetColumnValue(Of String)(Columns.Telemovel)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Telemovel, value)
            End Set
        End Property

        Public Shared ReadOnly Property TelemovelColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Telemovel")
            End Get
        End Property

        Public Property Tipo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Tipo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Tipo, value)
            End Set
        End Property

        Public Shared ReadOnly Property TipoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Tipo")
            End Get
        End Property

        ''' <summary>
        ''' Constant column names used by the property bodies above. Each value must equal the name
        ''' given to AddColumn in Schema, and callers can use them to name columns in queries.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_EncarregadoEducacao As String = "Pk_EncarregadoEducacao"
            Public Const CodigoEnquadramento As String = "CodigoEnquadramento"
            Public Const Email As String = "Email"
            Public Const Fk_CodigoPostal As String = "Fk_CodigoPostal"
            Public Const Fk_FormacaoProfissional As String = "Fk_FormacaoProfissional"
            Public Const Fk_Nacionalidade As String = "Fk_Nacionalidade"
            Public Const Fk_Naturalidade As String = "Fk_Naturalidade"
            Public Const Fk_Profissao As String = "Fk_Profissao"
            Public Const Fk_Provincia As String = "Fk_Provincia"
            Public Const Fk_SituacaoEmprego As String = "Fk_SituacaoEmprego"
            Public Const Nif As String = "Nif"
            Public Const Nome As String = "Nome"
            Public Const Residencia As String = "Residencia"
            Public Const Telefone As String = "Telefone"
            Public Const Telemovel As String = "Telemovel"
            Public Const Tipo As String = "Tipo"
        End Class

    End Class

End Namespace
