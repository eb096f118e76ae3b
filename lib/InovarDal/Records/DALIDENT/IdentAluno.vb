' Record class of the table IdentAluno (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class IdentAluno
        Inherits ActiveRecord(Of IdentAluno)

        ''' <summary>
        ''' Shared cache for the IdentAluno table description. It is built on the first read of
        ''' Schema and then reused by every instance, by GetSchema and by all the shared *Column
        ''' properties.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record and calls MarkNew, so the ActiveRecord base treats it as not yet
        ''' stored.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads through LoadByKey, matching keyID against Pk_IdentAluno, the only column declared
        ''' in Schema with the two extra True flags.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads through LoadByParam on one named column, such as Columns.NumeroProcesso together
        ''' with a process number. Taking the name from Columns keeps it identical to the Schema
        ''' entry.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Describes the table once, with "Identificacao" as the second constructor argument,
        ''' through 65 AddColumn calls, one for each of the 65 constants in Columns. Each DbType has
        ''' to match the type its property reads: Int32 for Integer, DateTime for Date and String
        ''' for String.
        ''' </summary>
        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The table reaches _schema only after the last AddColumn, so a non-Nothing
                ' _schema holds all 65 columns.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("IdentAluno", "Identificacao")
                    ' The key column is the only one given the two extra True flags. Its property
                    ' reads Integer, so the DbType and the property type must change together.
                    t.AddColumn("Pk_IdentAluno", DbType.Int32, True, True)
                    ' Bi is declared Int32, while Cedula, Passaporte and OutroDocIdent are String.
                    ' An Int32 holds at most 2,147,483,647, so a larger number cannot be stored
                    ' here.
                    t.AddColumn("Bi", DbType.Int32)
                    ' The CP3, CP4 and CPLocalidade columns come in Mae and Pai pairs of Strings,
                    ' each with its own property. Nothing in this class copies or compares one
                    ' member of a pair with the other.
                    t.AddColumn("CP3Mae", DbType.String)
                    t.AddColumn("CP3Pai", DbType.String)
                    t.AddColumn("CP4Mae", DbType.String)
                    t.AddColumn("CP4Pai", DbType.String)
                    t.AddColumn("CPLocalidadeMae", DbType.String)
                    t.AddColumn("CPLocalidadePai", DbType.String)
                    t.AddColumn("Cedula", DbType.String)
                    ' The four Codigo_Nivel and Codigo_Socio columns are Int32 and, unlike several
                    ' other Int32 columns here, each has a HasValue companion property.
                    t.AddColumn("Codigo_Nivel_Mae", DbType.Int32)
                    t.AddColumn("Codigo_Nivel_Pai", DbType.Int32)
                    t.AddColumn("Codigo_Socio_Mae", DbType.Int32)
                    t.AddColumn("Codigo_Socio_Pai", DbType.Int32)
                    ' Data_Bi, Nascimento and ValidadeDocIdent are the three DateTime columns.
                    ' Each has a HasValue companion, so callers can ask HasColumnValue about the
                    ' column before reading the Date.
                    t.AddColumn("Data_Bi", DbType.DateTime)
                    t.AddColumn("Email", DbType.String)
                    t.AddColumn("Email_Mae", DbType.String)
                    t.AddColumn("Email_Pai", DbType.String)
                    t.AddColumn("EntidadeEmpregadoraMae", DbType.String)
                    t.AddColumn("EntidadeEmpregadoraPai", DbType.String)
                    ' Fk_Comuna, Fk_Municipio and the four Fk_Provincia columns are Int32 with no
                    ' HasValue companion, so this class offers only their typed value.
                    t.AddColumn("Fk_Comuna", DbType.Int32)
                    t.AddColumn("Fk_Municipio", DbType.Int32)
                    t.AddColumn("Fk_Provincia", DbType.Int32)
                    t.AddColumn("Fk_ProvinciaMae", DbType.Int32)
                    t.AddColumn("Fk_ProvinciaPai", DbType.Int32)
                    t.AddColumn("Fk_ProvinciaResidencia", DbType.Int32)
                    ' Of the Id_ columns, Id_Freguesia_Residencia and Id_TipoDocIdent are the two
                    ' without a HasValue companion; every other Id_ column has one.
                    t.AddColumn("Id_Arquivo", DbType.Int32)
                    t.AddColumn("Id_Codigo_Postal", DbType.Int32)
                    t.AddColumn("Id_Freguesia_Residencia", DbType.Int32)
                    t.AddColumn("Id_Nacionalidade", DbType.Int32)
                    t.AddColumn("Id_Nacionalidade_Mae", DbType.Int32)
                    t.AddColumn("Id_Nacionalidade_Pai", DbType.Int32)
                    t.AddColumn("Id_Naturalidade", DbType.Int32)
                    t.AddColumn("Id_NaturalidadePais", DbType.Int32)
                    t.AddColumn("Id_Naturalidade_Mae", DbType.Int32)
                    t.AddColumn("Id_Naturalidade_Pai", DbType.Int32)
                    t.AddColumn("Id_Servico_Social", DbType.Int32)
                    t.AddColumn("Id_SituacaoEmp_Mae", DbType.Int32)
                    t.AddColumn("Id_SituacaoEmp_Pai", DbType.Int32)
                    t.AddColumn("Id_TipoDocIdent", DbType.Int32)
                    t.AddColumn("Mae", DbType.String)
                    t.AddColumn("MoradaMae", DbType.String)
                    t.AddColumn("MoradaPai", DbType.String)
                    t.AddColumn("NElementosAgregado", DbType.Int32)
                    ' NFiscal, NFiscalMAE and NFiscalPAI are Int32 with the same 2,147,483,647
                    ' ceiling as Bi, and none of them has a HasValue companion.
                    t.AddColumn("NFiscal", DbType.Int32)
                    t.AddColumn("NFiscalMAE", DbType.Int32)
                    t.AddColumn("NFiscalPAI", DbType.Int32)
                    t.AddColumn("N_Benef", DbType.String)
                    t.AddColumn("Nascimento", DbType.DateTime)
                    ' Nome, Mae and Pai are separate String columns, distinct from the many
                    ' columns whose names merely end in Mae or Pai.
                    t.AddColumn("Nome", DbType.String)
                    t.AddColumn("NumeroProcesso", DbType.Int32)
                    t.AddColumn("OutroDocIdent", DbType.String)
                    t.AddColumn("Pai", DbType.String)
                    t.AddColumn("Passaporte", DbType.String)
                    t.AddColumn("Residencia", DbType.String)
                    t.AddColumn("Residencia2", DbType.String)
                    t.AddColumn("Sexo", DbType.String)
                    t.AddColumn("SubsidioEntidade", DbType.Int32)
                    t.AddColumn("SubsidioNumero", DbType.String)
                    ' TELEFONE1 to TELEFONE3 are spelled in upper case here, in Columns and in
                    ' their *Column lookups; the three spellings must stay identical.
                    t.AddColumn("TELEFONE1", DbType.String)
                    t.AddColumn("TELEFONE2", DbType.String)
                    t.AddColumn("TELEFONE3", DbType.String)
                    t.AddColumn("Telemovel", DbType.String)
                    t.AddColumn("Telemovel_Mae", DbType.String)
                    t.AddColumn("Telemovel_Pai", DbType.String)
                    t.AddColumn("ValidadeDocIdent", DbType.DateTime)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Override through which the ActiveRecord base gets the table description. It returns the
        ''' shared Schema, so base loads and saves see the same 65 columns as the typed properties.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Like every typed property below, the getter calls GetColumnValue with the property's
        ''' type and the setter calls SetColumnValue, both keyed by a Columns constant. The value is
        ''' therefore held by the base record rather than by a field here.
        ''' </summary>
        Public Property Pk_IdentAluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_IdentAluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_IdentAluno, value)
            End Set
        End Property

        ''' <summary>
        ''' Shared lookup of the key column's description by literal name. The first access of any
        ''' *Column property builds Schema if needed.
        ''' </summary>
        Public Shared ReadOnly Property Pk_IdentAlunoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_IdentAluno")
            End Get
        End Property

        ''' <summary>
        ''' The Integer type of Bi cannot represent an absent value, so BiHasValue below is what a
        ''' caller consults to learn whether a number is stored before relying on this getter.
        ''' </summary>
        Public Property Bi As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Bi)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Bi, value)
            End Set
        End Property

        ''' <summary>
        ''' Asks the base record, through HasColumnValue, about the Bi column. The same one-line
        ''' pattern serves all 20 HasValue properties in this class.
        ''' </summary>
        Public ReadOnly Property BiHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Bi)
            End Get
        End Property

        ''' <summary>
        ''' Returns the Bi column description by literal name; the string must match both the
        ''' AddColumn call and Columns.Bi.
        ''' </summary>
        Public Shared ReadOnly Property BiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Bi")
            End Get
        End Property

        ''' <summary>
        ''' String getters return whatever the base record holds for the column. This class applies
        ''' no trimming, length limit or format check to CP3Mae or to any other String column.
        ''' </summary>
        Public Property CP3Mae As String
            Get
                Return GetColumnValue(Of String)(Columns.CP3Mae)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CP3Mae, value)
            End Set
        End Property

        Public Shared ReadOnly Property CP3MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CP3Mae")
            End Get
        End Property

        Public Property CP3Pai As String
            Get
                Return GetColumnValue(Of String)(Columns.CP3Pai)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CP3Pai, value)
            End Set
        End Property

        Public Shared ReadOnly Property CP3PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CP3Pai")
            End Get
        End Property

        Public Property CP4Mae As String
            Get
                Return GetColumnValue(Of String)(Columns.CP4Mae)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CP4Mae, value)
            End Set
        End Property

        Public Shared ReadOnly Property CP4MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CP4Mae")
            End Get
        End Property

        Public Property CP4Pai As String
            Get
                Return GetColumnValue(Of String)(Columns.CP4Pai)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CP4Pai, value)
            End Set
        End Property

        Public Shared ReadOnly Property CP4PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CP4Pai")
            End Get
        End Property

        ''' <summary>
        ''' CPLocalidadeMae and CPLocalidadePai are stored separately from CP3Mae/CP4Mae and
        ''' CP3Pai/CP4Pai, so updating one column of a group leaves the others untouched.
        ''' </summary>
        Public Property CPLocalidadeMae As String
            Get
                Return GetColumnValue(Of String)(Columns.CPLocalidadeMae)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CPLocalidadeMae, value)
            End Set
        End Property

        Public Shared ReadOnly Property CPLocalidadeMaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CPLocalidadeMae")
            End Get
        End Property

        Public Property CPLocalidadePai As String
            Get
                Return GetColumnValue(Of String)(Columns.CPLocalidadePai)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CPLocalidadePai, value)
            End Set
        End Property

        Public Shared ReadOnly Property CPLocalidadePaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CPLocalidadePai")
            End Get
        End Property

        ''' <summary>
        ''' Cedula is a String, unlike the Int32 Bi, so it keeps whatever characters were written,
        ''' including leading zeros.
        ''' </summary>
        Public Property Cedula As String
            Get
                Return GetColumnValue(Of String)(Columns.Cedula)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Cedula, value)
            End Set
        End Property

        Public Shared ReadOnly Property CedulaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Cedula")
            End Get
        End Property

        ''' <summary>
        ''' Codigo_Nivel_Mae is one of the Int32 columns paired with a HasValue property; read
        ''' Codigo_Nivel_MaeHasValue first when an absent value must not be taken for a number.
        ''' </summary>
        Public Property Codigo_Nivel_Mae As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Codigo_Nivel_Mae)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Codigo_Nivel_Mae, value)
            End Set
        End Property

        Public ReadOnly Property Codigo_Nivel_MaeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Codigo_Nivel_Mae)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Nivel_MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Codigo_Nivel_Mae")
            End Get
        End Property

        ''' <summary>
        ''' The Pai half mirrors Codigo_Nivel_Mae member for member: a value property, a HasValue
        ''' property, then a *Column property.
        ''' </summary>
        Public Property Codigo_Nivel_Pai As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Codigo_Nivel_Pai)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Codigo_Nivel_Pai, value)
            End Set
        End Property

        Public ReadOnly Property Codigo_Nivel_PaiHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Codigo_Nivel_Pai)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Nivel_PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Codigo_Nivel_Pai")
            End Get
        End Property

        ''' <summary>
        ''' Codigo_Socio_Mae and Codigo_Socio_Pai each have their own value and HasValue property,
        ''' and setting one does not touch the other.
        ''' </summary>
        Public Property Codigo_Socio_Mae As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Codigo_Socio_Mae)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Codigo_Socio_Mae, value)
            End Set
        End Property

        Public ReadOnly Property Codigo_Socio_MaeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Codigo_Socio_Mae)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Socio_MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Codigo_Socio_Mae")
            End Get
        End Property

        Public Property Codigo_Socio_Pai As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Codigo_Socio_Pai)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Codigo_Socio_Pai, value)
            End Set
        End Property

        Public ReadOnly Property Codigo_Socio_PaiHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Codigo_Socio_Pai)
            End Get
        End Property

        Public Shared ReadOnly Property Codigo_Socio_PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Codigo_Socio_Pai")
            End Get
        End Property

        ''' <summary>
        ''' Data_Bi is read as Date, the VB name for DateTime, which matches DbType.DateTime in
        ''' Schema.
        ''' </summary>
        Public Property Data_Bi As Date
            Get
                Return GetColumnValue(Of Date)(Columns.Data_Bi)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.Data_Bi, value)
            End Set
        End Property

        Public ReadOnly Property Data_BiHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Data_Bi)
            End Get
        End Property

        Public Shared ReadOnly Property Data_BiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Data_Bi")
            End Get
        End Property

        ''' <summary>
        ''' Email, Email_Mae and Email_Pai are three independent String columns, and no address
        ''' format is checked in this class.
        ''' </summary>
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

        Public Property Email_Mae As String
            Get
                Return GetColumnValue(Of String)(Columns.Email_Mae)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Email_Mae, value)
            End Set
        End Property

        Public Shared ReadOnly Property Email_MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Email_Mae")
            End Get
        End Property

        Public Property Email_Pai As String
            Get
                Return GetColumnValue(Of String)(Columns.Email_Pai)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Email_Pai, value)
            End Set
        End Property

        Public Shared ReadOnly Property Email_PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Email_Pai")
            End Get
        End Property

        ''' <summary>
        ''' EntidadeEmpregadoraMae and EntidadeEmpregadoraPai are plain String columns with no
        ''' HasValue companion, as is every String column here.
        ''' </summary>
        Public Property EntidadeEmpregadoraMae As String
            Get
                Return GetColumnValue(Of String)(Columns.EntidadeEmpregadoraMae)
            End Get
            Set(value As String)
                SetColumnValue(Columns.EntidadeEmpregadoraMae, value)
            End Set
        End Property

        Public Shared ReadOnly Property EntidadeEmpregadoraMaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EntidadeEmpregadoraMae")
            End Get
        End Property

        Public Property EntidadeEmpregadoraPai As String
            Get
                Return GetColumnValue(Of String)(Columns.EntidadeEmpregadoraPai)
            End Get
            Set(value As String)
                SetColumnValue(Columns.EntidadeEmpregadoraPai, value)
            End Set
        End Property

        Public Shared ReadOnly Property EntidadeEmpregadoraPaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EntidadeEmpregadoraPai")
            End Get
        End Property

        ''' <summary>
        ''' Fk_Comuna, Fk_Municipio and Fk_Provincia each hold one Int32 number. This class neither
        ''' loads the rows they name nor checks that they agree with one another.
        ''' </summary>
        Public Property Fk_Comuna As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Comuna)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Comuna, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ComunaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Comuna")
            End Get
        End Property

        Public Property Fk_Municipio As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Municipio)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Municipio, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_MunicipioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Municipio")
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

        Public Shared ReadOnly Property Fk_ProvinciaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Provincia")
            End Get
        End Property

        ''' <summary>
        ''' Fk_ProvinciaMae, Fk_ProvinciaPai and Fk_ProvinciaResidencia are separate columns from
        ''' Fk_Provincia, so each must be set on its own.
        ''' </summary>
        Public Property Fk_ProvinciaMae As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ProvinciaMae)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ProvinciaMae, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ProvinciaMaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ProvinciaMae")
            End Get
        End Property

        Public Property Fk_ProvinciaPai As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ProvinciaPai)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ProvinciaPai, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ProvinciaPaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ProvinciaPai")
            End Get
        End Property

        Public Property Fk_ProvinciaResidencia As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ProvinciaResidencia)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ProvinciaResidencia, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ProvinciaResidenciaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ProvinciaResidencia")
            End Get
        End Property

        ''' <summary>
        ''' For each Integer or Date column that has a companion, the HasValue property follows the
        ''' value property and precedes its *Column property, and both use the same Columns
        ''' constant.
        ''' </summary>
        Public Property Id_Arquivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Arquivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Arquivo, value)
            End Set
        End Property

        Public ReadOnly Property Id_ArquivoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Arquivo)
            End Get
        End Property

        Public Shared ReadOnly Property Id_ArquivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Arquivo")
            End Get
        End Property

        ''' <summary>
        ''' Id_Codigo_Postal is an Int32 column, separate from the String CP3 and CP4 columns; this
        ''' class keeps no link between them.
        ''' </summary>
        Public Property Id_Codigo_Postal As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Codigo_Postal)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Codigo_Postal, value)
            End Set
        End Property

        Public ReadOnly Property Id_Codigo_PostalHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Codigo_Postal)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Codigo_PostalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Codigo_Postal")
            End Get
        End Property

        ''' <summary>
        ''' Id_Freguesia_Residencia has no HasValue companion, although the Id_ columns on either
        ''' side of it do.
        ''' </summary>
        Public Property Id_Freguesia_Residencia As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Freguesia_Residencia)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Freguesia_Residencia, value)
            End Set
        End Property

        Public Shared ReadOnly Property Id_Freguesia_ResidenciaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Freguesia_Residencia")
            End Get
        End Property

        ''' <summary>
        ''' Id_Nacionalidade, Id_Nacionalidade_Mae and Id_Nacionalidade_Pai form a trio, each with
        ''' its own value, HasValue and *Column properties.
        ''' </summary>
        Public Property Id_Nacionalidade As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Nacionalidade)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Nacionalidade, value)
            End Set
        End Property

        Public ReadOnly Property Id_NacionalidadeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Nacionalidade)
            End Get
        End Property

        Public Shared ReadOnly Property Id_NacionalidadeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Nacionalidade")
            End Get
        End Property

        Public Property Id_Nacionalidade_Mae As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Nacionalidade_Mae)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Nacionalidade_Mae, value)
            End Set
        End Property

        Public ReadOnly Property Id_Nacionalidade_MaeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Nacionalidade_Mae)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Nacionalidade_MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Nacionalidade_Mae")
            End Get
        End Property

        Public Property Id_Nacionalidade_Pai As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Nacionalidade_Pai)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Nacionalidade_Pai, value)
            End Set
        End Property

        Public ReadOnly Property Id_Nacionalidade_PaiHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Nacionalidade_Pai)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Nacionalidade_PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Nacionalidade_Pai")
            End Get
        End Property

        ''' <summary>
        ''' Id_Naturalidade and Id_NaturalidadePais differ only by the Pais suffix with no
        ''' underscore, while Id_Naturalidade_Mae and Id_Naturalidade_Pai use an underscore. All
        ''' four are distinct columns, so the exact spelling decides which one is read.
        ''' </summary>
        Public Property Id_Naturalidade As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Naturalidade)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Naturalidade, value)
            End Set
        End Property

        Public ReadOnly Property Id_NaturalidadeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Naturalidade)
            End Get
        End Property

        Public Shared ReadOnly Property Id_NaturalidadeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Naturalidade")
            End Get
        End Property

        Public Property Id_NaturalidadePais As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_NaturalidadePais)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_NaturalidadePais, value)
            End Set
        End Property

        Public ReadOnly Property Id_NaturalidadePaisHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_NaturalidadePais)
            End Get
        End Property

        Public Shared ReadOnly Property Id_NaturalidadePaisColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_NaturalidadePais")
            End Get
        End Property

        Public Property Id_Naturalidade_Mae As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Naturalidade_Mae)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Naturalidade_Mae, value)
            End Set
        End Property

        Public ReadOnly Property Id_Naturalidade_MaeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Naturalidade_Mae)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Naturalidade_MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Naturalidade_Mae")
            End Get
        End Property

        Public Property Id_Naturalidade_Pai As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Naturalidade_Pai)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Naturalidade_Pai, value)
            End Set
        End Property

        Public ReadOnly Property Id_Naturalidade_PaiHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Naturalidade_Pai)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Naturalidade_PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Naturalidade_Pai")
            End Get
        End Property

        ''' <summary>
        ''' Id_Servico_Social has a HasValue companion, whereas SubsidioEntidade has none.
        ''' </summary>
        Public Property Id_Servico_Social As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_Servico_Social)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_Servico_Social, value)
            End Set
        End Property

        Public ReadOnly Property Id_Servico_SocialHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_Servico_Social)
            End Get
        End Property

        Public Shared ReadOnly Property Id_Servico_SocialColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_Servico_Social")
            End Get
        End Property

        ''' <summary>
        ''' Id_SituacaoEmp_Mae and Id_SituacaoEmp_Pai each carry a HasValue companion, unlike
        ''' EntidadeEmpregadoraMae and EntidadeEmpregadoraPai.
        ''' </summary>
        Public Property Id_SituacaoEmp_Mae As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_SituacaoEmp_Mae)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_SituacaoEmp_Mae, value)
            End Set
        End Property

        Public ReadOnly Property Id_SituacaoEmp_MaeHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_SituacaoEmp_Mae)
            End Get
        End Property

        Public Shared ReadOnly Property Id_SituacaoEmp_MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_SituacaoEmp_Mae")
            End Get
        End Property

        Public Property Id_SituacaoEmp_Pai As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_SituacaoEmp_Pai)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_SituacaoEmp_Pai, value)
            End Set
        End Property

        Public ReadOnly Property Id_SituacaoEmp_PaiHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Id_SituacaoEmp_Pai)
            End Get
        End Property

        Public Shared ReadOnly Property Id_SituacaoEmp_PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_SituacaoEmp_Pai")
            End Get
        End Property

        ''' <summary>
        ''' Id_TipoDocIdent has no HasValue companion, while ValidadeDocIdent does; OutroDocIdent is
        ''' a String column.
        ''' </summary>
        Public Property Id_TipoDocIdent As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Id_TipoDocIdent)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Id_TipoDocIdent, value)
            End Set
        End Property

        Public Shared ReadOnly Property Id_TipoDocIdentColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Id_TipoDocIdent")
            End Get
        End Property

        ''' <summary>
        ''' Mae is a String column of its own, and the getter returns it with the String type and no
        ''' further conversion in this class.
        ''' </summary>
        Public Property Mae As String
            Get
                Return GetColumnValue(Of String)(Columns.Mae)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Mae, value)
            End Set
        End Property

        Public Shared ReadOnly Property MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Mae")
            End Get
        End Property

        ''' <summary>
        ''' MoradaMae and MoradaPai are separate from Residencia and Residencia2, so writing one
        ''' address column leaves the others as they were.
        ''' </summary>
        Public Property MoradaMae As String
            Get
                Return GetColumnValue(Of String)(Columns.MoradaMae)
            End Get
            Set(value As String)
                SetColumnValue(Columns.MoradaMae, value)
            End Set
        End Property

        Public Shared ReadOnly Property MoradaMaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MoradaMae")
            End Get
        End Property

        Public Property MoradaPai As String
            Get
                Return GetColumnValue(Of String)(Columns.MoradaPai)
            End Get
            Set(value As String)
                SetColumnValue(Columns.MoradaPai, value)
            End Set
        End Property

        Public Shared ReadOnly Property MoradaPaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MoradaPai")
            End Get
        End Property

        ''' <summary>
        ''' NElementosAgregado is a plain Int32, and this class rejects no value, zero and negative
        ''' numbers included.
        ''' </summary>
        Public Property NElementosAgregado As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NElementosAgregado)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NElementosAgregado, value)
            End Set
        End Property

        Public Shared ReadOnly Property NElementosAgregadoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NElementosAgregado")
            End Get
        End Property

        ''' <summary>
        ''' NFiscalMAE and NFiscalPAI end in upper-case MAE and PAI, unlike the Mae/Pai suffixes
        ''' elsewhere; their constants and literals follow that spelling exactly.
        ''' </summary>
        Public Property NFiscal As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NFiscal)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NFiscal, value)
            End Set
        End Property

        Public Shared ReadOnly Property NFiscalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NFiscal")
            End Get
        End Property

        Public Property NFiscalMAE As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NFiscalMAE)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NFiscalMAE, value)
            End Set
        End Property

        Public Shared ReadOnly Property NFiscalMAEColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NFiscalMAE")
            End Get
        End Property

        Public Property NFiscalPAI As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NFiscalPAI)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NFiscalPAI, value)
            End Set
        End Property

        Public Shared ReadOnly Property NFiscalPAIColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NFiscalPAI")
            End Get
        End Property

        ''' <summary>
        ''' N_Benef is a String, so unlike the Int32 number columns it can keep letters and leading
        ''' zeros.
        ''' </summary>
        Public Property N_Benef As String
            Get
                Return GetColumnValue(Of String)(Columns.N_Benef)
            End Get
            Set(value As String)
                SetColumnValue(Columns.N_Benef, value)
            End Set
        End Property

        Public Shared ReadOnly Property N_BenefColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("N_Benef")
            End Get
        End Property

        ''' <summary>
        ''' Nascimento is read as Date; check NascimentoHasValue when the column may be unset.
        ''' </summary>
        Public Property Nascimento As Date
            Get
                Return GetColumnValue(Of Date)(Columns.Nascimento)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.Nascimento, value)
            End Set
        End Property

        Public ReadOnly Property NascimentoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Nascimento)
            End Get
        End Property

        Public Shared ReadOnly Property NascimentoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Nascimento")
            End Get
        End Property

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
        ''' NumeroProcesso is a separate Int32 from the key Pk_IdentAluno. LoadByKey uses the key,
        ''' so loading by NumeroProcesso goes through the name-and-value constructor.
        ''' </summary>
        Public Property NumeroProcesso As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroProcesso)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroProcesso, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroProcessoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroProcesso")
            End Get
        End Property

        ''' <summary>
        ''' OutroDocIdent, Passaporte and Cedula are String columns stored side by side, and this
        ''' class sets none of them from another.
        ''' </summary>
        Public Property OutroDocIdent As String
            Get
                Return GetColumnValue(Of String)(Columns.OutroDocIdent)
            End Get
            Set(value As String)
                SetColumnValue(Columns.OutroDocIdent, value)
            End Set
        End Property

        Public Shared ReadOnly Property OutroDocIdentColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("OutroDocIdent")
            End Get
        End Property

        Public Property Pai As String
            Get
                Return GetColumnValue(Of String)(Columns.Pai)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Pai, value)
            End Set
        End Property

        Public Shared ReadOnly Property PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pai")
            End Get
        End Property

        Public Property Passaporte As String
            Get
                Return GetColumnValue(Of String)(Columns.Passaporte)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Passaporte, value)
            End Set
        End Property

        Public Shared ReadOnly Property PassaporteColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Passaporte")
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

        Public Property Residencia2 As String
            Get
                Return GetColumnValue(Of String)(Columns.Residencia2)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Residencia2, value)
            End Set
        End Property

        Public Shared ReadOnly Property Residencia2Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Residencia2")
            End Get
        End Property

        ''' <summary>
        ''' Sexo is a String column, and this class restricts it to no fixed set of values.
        ''' </summary>
        Public Property Sexo As String
            Get
                Return GetColumnValue(Of String)(Columns.Sexo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Sexo, value)
            End Set
        End Property

        Public Shared ReadOnly Property SexoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Sexo")
            End Get
        End Property

        ''' <summary>
        ''' SubsidioEntidade is an Int32 and SubsidioNumero is a String, and the two are written
        ''' independently.
        ''' </summary>
        Public Property SubsidioEntidade As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.SubsidioEntidade)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.SubsidioEntidade, value)
            End Set
        End Property

        Public Shared ReadOnly Property SubsidioEntidadeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SubsidioEntidade")
            End Get
        End Property

        Public Property SubsidioNumero As String
            Get
                Return GetColumnValue(Of String)(Columns.SubsidioNumero)
            End Get
            Set(value As String)
                SetColumnValue(Columns.SubsidioNumero, value)
            End Set
        End Property

        Public Shared ReadOnly Property SubsidioNumeroColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SubsidioNumero")
            End Get
        End Property

        ''' <summary>
        ''' The three numbered TELEFONE columns, plus Telemovel, Telemovel_Mae and Telemovel_Pai,
        ''' are all Strings, so any characters written are kept.
        ''' </summary>
        Public Property TELEFONE1 As String
            Get
                Return GetColumnValue(Of String)(Columns.TELEFONE1)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TELEFONE1, value)
            End Set
        End Property

        Public Shared ReadOnly Property TELEFONE1Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TELEFONE1")
            End Get
        End Property

        Public Property TELEFONE2 As String
            Get
                Return GetColumnValue(Of String)(Columns.TELEFONE2)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TELEFONE2, value)
            End Set
        End Property

        Public Shared ReadOnly Property TELEFONE2Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TELEFONE2")
            End Get
        End Property

        Public Property TELEFONE3 As String
            Get
                Return GetColumnValue(Of String)(Columns.TELEFONE3)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TELEFONE3, value)
            End Set
        End Property

        Public Shared ReadOnly Property TELEFONE3Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TELEFONE3")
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

        Public Property Telemovel_Mae As String
            Get
                Return GetColumnValue(Of String)(Columns.Telemovel_Mae)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Telemovel_Mae, value)
            End Set
        End Property

        Public Shared ReadOnly Property Telemovel_MaeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Telemovel_Mae")
            End Get
        End Property

        Public Property Telemovel_Pai As String
            Get
                Return GetColumnValue(Of String)(Columns.Telemovel_Pai)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Telemovel_Pai, value)
            End Set
        End Property

        Public Shared ReadOnly Property Telemovel_PaiColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Telemovel_Pai")
            End Get
        End Property

        ''' <summary>
        ''' ValidadeDocIdent is read as Date and has a HasValue companion below, the last one in the
        ''' class.
        ''' </summary>
        Public Property ValidadeDocIdent As Date
            Get
                Return GetColumnValue(Of Date)(Columns.ValidadeDocIdent)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.ValidadeDocIdent, value)
            End Set
        End Property

        Public ReadOnly Property ValidadeDocIdentHasValue As Boolean
            Get
                Return HasColumnValue(Columns.ValidadeDocIdent)
            End Get
        End Property

        Public Shared ReadOnly Property ValidadeDocIdentColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ValidadeDocIdent")
            End Get
        End Property

        ''' <summary>
        ''' Names of all 65 columns, used by every getter, setter and HasValue property. Each must
        ''' match its AddColumn name and the literal in its *Column property, since the three are
        ''' written separately.
        ''' </summary>
        Public NotInheritable Class Columns
            ''' <summary>
            ''' As VB Const strings these are compiled into each caller, so a renamed constant
            ''' requires rebuilding the callers that use it.
            ''' </summary>
            Public Const Pk_IdentAluno As String = "Pk_IdentAluno"
            Public Const Bi As String = "Bi"
            Public Const CP3Mae As String = "CP3Mae"
            Public Const CP3Pai As String = "CP3Pai"
            Public Const CP4Mae As String = "CP4Mae"
            Public Const CP4Pai As String = "CP4Pai"
            Public Const CPLocalidadeMae As String = "CPLocalidadeMae"
            Public Const CPLocalidadePai As String = "CPLocalidadePai"
            Public Const Cedula As String = "Cedula"
            Public Const Codigo_Nivel_Mae As String = "Codigo_Nivel_Mae"
            Public Const Codigo_Nivel_Pai As String = "Codigo_Nivel_Pai"
            Public Const Codigo_Socio_Mae As String = "Codigo_Socio_Mae"
            Public Const Codigo_Socio_Pai As String = "Codigo_Socio_Pai"
            Public Const Data_Bi As String = "Data_Bi"
            Public Const Email As String = "Email"
            Public Const Email_Mae As String = "Email_Mae"
            Public Const Email_Pai As String = "Email_Pai"
            Public Const EntidadeEmpregadoraMae As String = "EntidadeEmpregadoraMae"
            Public Const EntidadeEmpregadoraPai As String = "EntidadeEmpregadoraPai"
            Public Const Fk_Comuna As String = "Fk_Comuna"
            Public Const Fk_Municipio As String = "Fk_Municipio"
            Public Const Fk_Provincia As String = "Fk_Provincia"
            Public Const Fk_ProvinciaMae As String = "Fk_ProvinciaMae"
            Public Const Fk_ProvinciaPai As String = "Fk_ProvinciaPai"
            Public Const Fk_ProvinciaResidencia As String = "Fk_ProvinciaResidencia"
            Public Const Id_Arquivo As String = "Id_Arquivo"
            Public Const Id_Codigo_Postal As String = "Id_Codigo_Postal"
            Public Const Id_Freguesia_Residencia As String = "Id_Freguesia_Residencia"
            Public Const Id_Nacionalidade As String = "Id_Nacionalidade"
            Public Const Id_Nacionalidade_Mae As String = "Id_Nacionalidade_Mae"
            Public Const Id_Nacionalidade_Pai As String = "Id_Nacionalidade_Pai"
            Public Const Id_Naturalidade As String = "Id_Naturalidade"
            Public Const Id_NaturalidadePais As String = "Id_NaturalidadePais"
            Public Const Id_Naturalidade_Mae As String = "Id_Naturalidade_Mae"
            Public Const Id_Naturalidade_Pai As String = "Id_Naturalidade_Pai"
            Public Const Id_Servico_Social As String = "Id_Servico_Social"
            Public Const Id_SituacaoEmp_Mae As String = "Id_SituacaoEmp_Mae"
            Public Const Id_SituacaoEmp_Pai As String = "Id_SituacaoEmp_Pai"
            Public Const Id_TipoDocIdent As String = "Id_TipoDocIdent"
            Public Const Mae As String = "Mae"
            Public Const MoradaMae As String = "MoradaMae"
            Public Const MoradaPai As String = "MoradaPai"
            Public Const NElementosAgregado As String = "NElementosAgregado"
            Public Const NFiscal As String = "NFiscal"
            Public Const NFiscalMAE As String = "NFiscalMAE"
            Public Const NFiscalPAI As String = "NFiscalPAI"
            Public Const N_Benef As String = "N_Benef"
            Public Const Nascimento As String = "Nascimento"
            Public Const Nome As String = "Nome"
            Public Const NumeroProcesso As String = "NumeroProcesso"
            Public Const OutroDocIdent As String = "OutroDocIdent"
            Public Const Pai As String = "Pai"
            Public Const Passaporte As String = "Passaporte"
            Public Const Residencia As String = "Residencia"
            Public Const Residencia2 As String = "Residencia2"
            Public Const Sexo As String = "Sexo"
            Public Const SubsidioEntidade As String = "SubsidioEntidade"
            Public Const SubsidioNumero As String = "SubsidioNumero"
            ''' <summary>
            ''' Upper-case names such as TELEFONE1 are kept exactly as the column is spelled in
            ''' Schema.
            ''' </summary>
            Public Const TELEFONE1 As String = "TELEFONE1"
            Public Const TELEFONE2 As String = "TELEFONE2"
            Public Const TELEFONE3 As String = "TELEFONE3"
            Public Const Telemovel As String = "Telemovel"
            Public Const Telemovel_Mae As String = "Telemovel_Mae"
            Public Const Telemovel_Pai As String = "Telemovel_Pai"
            Public Const ValidadeDocIdent As String = "ValidadeDocIdent"
        End Class

    End Class

End Namespace
