' Record class of the table Escola (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class Escola
        Inherits ActiveRecord(Of Escola)

        ''' <summary>
        ''' Shared cache for the Escola table definition. It stays Nothing until Schema is first
        ''' read, then every instance and every static ...Column property reuses it.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' A record flagged with MarkNew carries no loaded values, so saving it through the
            ' ActiveRecord base inserts a row rather than updating one.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' keyID is compared with Pk_Escola, the one column the schema registers as key.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads through LoadByParam using a single column and value. Take columnName from
            ' Columns so the name matches a schema entry exactly.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The table is assembled lazily: only the first read runs the twenty AddColumn
                ' steps, and each later call returns what _schema already holds.
                If _schema Is Nothing Then
                    ' Every table in this set is created with the same second argument,
                    ' "Profissional", next to its own table name.
                    Dim t As New TableSchema.Table("Escola", "Profissional")
                    ' Pk_Escola is the only column added with the extra True, True arguments. The
                    ' other nineteen are added with just a name and a DbType.
                    t.AddColumn("Pk_Escola", DbType.Int32, True, True)
                    ' The eight String columns starting here, together with LocalidadeImpressao at
                    ' the end, have no HasValue companion. String is a reference type, so their
                    ' getters are not bound to a non-null value the way the Integer and Boolean
                    ' getters are.
                    t.AddColumn("Morada", DbType.String)
                    t.AddColumn("NomeImpressao", DbType.String)
                    t.AddColumn("NomeOrgaoGestao", DbType.String)
                    t.AddColumn("NomeServicosAdm", DbType.String)
                    t.AddColumn("Telefone", DbType.String)
                    t.AddColumn("Telemovel", DbType.String)
                    t.AddColumn("Fax", DbType.String)
                    t.AddColumn("Email", DbType.String)
                    ' Six Int32 foreign-key columns follow, and each of them gets a HasValue
                    ' property further down.
                    t.AddColumn("Fk_CodigoPostal", DbType.Int32)
                    t.AddColumn("Fk_OrgaoGestao", DbType.Int32)
                    t.AddColumn("Fk_ServicosAdm", DbType.Int32)
                    t.AddColumn("Fk_Freguesia", DbType.Int32)
                    t.AddColumn("Fk_Concelho", DbType.Int32)
                    t.AddColumn("Fk_Distrito", DbType.Int32)
                    ' Nif is registered as Int32. Its property is therefore Integer, and it
                    ' follows the same HasValue pattern as the foreign keys.
                    t.AddColumn("Nif", DbType.Int32)
                    ' The two Boolean columns, EscolaPrivada and ImprimeFreguesiaNosMapas, also
                    ' get HasValue companions, because a Boolean getter can only yield True or
                    ' False.
                    t.AddColumn("EscolaPrivada", DbType.Boolean)
                    ' Apart from the key, Fk_EscolaMISI is the only Int32 column without a
                    ' HasValue property.
                    t.AddColumn("Fk_EscolaMISI", DbType.Int32)
                    t.AddColumn("ImprimeFreguesiaNosMapas", DbType.Boolean)
                    t.AddColumn("LocalidadeImpressao", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' This is the override the ActiveRecord base calls for metadata. It defers to Schema, so
        ''' instance and static lookups share one definition.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Escola As Integer
            Get
                ' Reads through the Columns constant. Renaming a column means updating three
                ' things together: the constant, the AddColumn call, and the literal in the
                ' matching ...Column property.
                Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Escola, value)
            End Set
        End Property

        ''' <summary>
        ''' Static lookups like this one pass the name as a literal rather than the Columns
        ''' constant, so both spellings must stay in step.
        ''' </summary>
        Public Shared ReadOnly Property Pk_EscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Escola")
            End Get
        End Property

        Public Property Morada As String
            Get
                ' String getters need no HasValue partner, since the String type can itself
                ' represent an absent value.
                Return GetColumnValue(Of String)(Columns.Morada)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Morada, value)
            End Set
        End Property

        Public Shared ReadOnly Property MoradaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Morada")
            End Get
        End Property

        Public Property NomeImpressao As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeImpressao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeImpressao, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeImpressaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeImpressao")
            End Get
        End Property

        Public Property NomeOrgaoGestao As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeOrgaoGestao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeOrgaoGestao, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeOrgaoGestaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeOrgaoGestao")
            End Get
        End Property

        Public Property NomeServicosAdm As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeServicosAdm)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeServicosAdm, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeServicosAdmColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeServicosAdm")
            End Get
        End Property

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

        Public Property Fax As String
            Get
                Return GetColumnValue(Of String)(Columns.Fax)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Fax, value)
            End Set
        End Property

        Public Shared ReadOnly Property FaxColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fax")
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
        ''' This is the first of the foreign keys with a HasValue companion. An Integer property
        ''' cannot return Nothing, so Fk_CodigoPostal alone cannot show whether the column is set.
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
        ''' Returns HasColumnValue for Fk_CodigoPostal. Check it before relying on the Integer
        ''' getter wherever an unset key must be told apart from a stored number.
        ''' </summary>
        Public ReadOnly Property Fk_CodigoPostalHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_CodigoPostal)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_CodigoPostalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_CodigoPostal")
            End Get
        End Property

        Public Property Fk_OrgaoGestao As Integer
            Get
                ' Same shape as Fk_CodigoPostal: an Integer read through its Columns constant,
                ' with Fk_OrgaoGestaoHasValue below for the presence check.
                Return GetColumnValue(Of Integer)(Columns.Fk_OrgaoGestao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_OrgaoGestao, value)
            End Set
        End Property

        ''' <summary>
        ''' Each HasValue property in this class passes its own Columns constant to HasColumnValue
        ''' and adds nothing more.
        ''' </summary>
        Public ReadOnly Property Fk_OrgaoGestaoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_OrgaoGestao)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_OrgaoGestaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_OrgaoGestao")
            End Get
        End Property

        Public Property Fk_ServicosAdm As Integer
            Get
                ' Fk_ServicosAdm, like the other foreign keys, is read as Integer; the HasValue
                ' property right below reports whether it is set.
                Return GetColumnValue(Of Integer)(Columns.Fk_ServicosAdm)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ServicosAdm, value)
            End Set
        End Property

        Public ReadOnly Property Fk_ServicosAdmHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_ServicosAdm)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ServicosAdmColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ServicosAdm")
            End Get
        End Property

        Public Property Fk_Freguesia As Integer
            Get
                ' Fk_Freguesia follows the same triple as the other foreign keys: an Integer
                ' property, a HasValue check and a static column lookup.
                Return GetColumnValue(Of Integer)(Columns.Fk_Freguesia)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Freguesia, value)
            End Set
        End Property

        Public ReadOnly Property Fk_FreguesiaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Freguesia)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_FreguesiaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Freguesia")
            End Get
        End Property

        Public Property Fk_Concelho As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Concelho)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Concelho, value)
            End Set
        End Property

        Public ReadOnly Property Fk_ConcelhoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Concelho)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_ConcelhoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Concelho")
            End Get
        End Property

        ''' <summary>
        ''' Fk_Distrito is the last of the six foreign keys that carry a HasValue companion.
        ''' </summary>
        Public Property Fk_Distrito As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Distrito)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Distrito, value)
            End Set
        End Property

        Public ReadOnly Property Fk_DistritoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_Distrito)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_DistritoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Distrito")
            End Get
        End Property

        Public Property Nif As Integer
            Get
                ' Nif is read as Integer like the keys, so its values are bounded by the Int32
                ' range that Schema declares for it.
                Return GetColumnValue(Of Integer)(Columns.Nif)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Nif, value)
            End Set
        End Property

        ''' <summary>
        ''' Lets callers tell an unset Nif apart from one holding a number, which the Integer getter
        ''' alone cannot do.
        ''' </summary>
        Public ReadOnly Property NifHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Nif)
            End Get
        End Property

        Public Shared ReadOnly Property NifColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Nif")
            End Get
        End Property

        Public Property EscolaPrivada As Boolean
            Get
                ' A Boolean getter yields only True or False. Whether the column is set at all is
                ' known only from EscolaPrivadaHasValue.
                Return GetColumnValue(Of Boolean)(Columns.EscolaPrivada)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EscolaPrivada, value)
            End Set
        End Property

        ''' <summary>
        ''' Without this check, a caller reading EscolaPrivada cannot tell an unset column from one
        ''' that holds either Boolean value.
        ''' </summary>
        Public ReadOnly Property EscolaPrivadaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.EscolaPrivada)
            End Get
        End Property

        Public Shared ReadOnly Property EscolaPrivadaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EscolaPrivada")
            End Get
        End Property

        Public Property Fk_EscolaMISI As Integer
            Get
                ' Unlike the six foreign keys above, Fk_EscolaMISI has no HasValue property, so
                ' this Integer getter is the only way to read it.
                Return GetColumnValue(Of Integer)(Columns.Fk_EscolaMISI)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EscolaMISI, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_EscolaMISIColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_EscolaMISI")
            End Get
        End Property

        Public Property ImprimeFreguesiaNosMapas As Boolean
            Get
                ' This second Boolean column follows the same pattern as EscolaPrivada: the getter
                ' gives True or False, and presence is checked separately.
                Return GetColumnValue(Of Boolean)(Columns.ImprimeFreguesiaNosMapas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.ImprimeFreguesiaNosMapas, value)
            End Set
        End Property

        ''' <summary>
        ''' Returns HasColumnValue for ImprimeFreguesiaNosMapas. Use it to tell an unset column
        ''' apart from a stored False.
        ''' </summary>
        Public ReadOnly Property ImprimeFreguesiaNosMapasHasValue As Boolean
            Get
                Return HasColumnValue(Columns.ImprimeFreguesiaNosMapas)
            End Get
        End Property

        Public Shared ReadOnly Property ImprimeFreguesiaNosMapasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ImprimeFreguesiaNosMapas")
            End Get
        End Property

        Public Property LocalidadeImpressao As String
            Get
                ' LocalidadeImpressao is the last String column and is also the last one
                ' registered in Schema.
                Return GetColumnValue(Of String)(Columns.LocalidadeImpressao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.LocalidadeImpressao, value)
            End Set
        End Property

        ''' <summary>
        ''' The literal must match the name used in AddColumn for LocalidadeImpressao, or GetColumn
        ''' will not find the column definition.
        ''' </summary>
        Public Shared ReadOnly Property LocalidadeImpressaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("LocalidadeImpressao")
            End Get
        End Property

        ''' <summary>
        ''' Twenty constants, one for each AddColumn call in Schema. Every instance getter and
        ''' setter above reaches its column through them.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Escola As String = "Pk_Escola"
            Public Const Morada As String = "Morada"
            Public Const NomeImpressao As String = "NomeImpressao"
            Public Const NomeOrgaoGestao As String = "NomeOrgaoGestao"
            Public Const NomeServicosAdm As String = "NomeServicosAdm"
            Public Const Telefone As String = "Telefone"
            Public Const Telemovel As String = "Telemovel"
            Public Const Fax As String = "Fax"
            Public Const Email As String = "Email"
            Public Const Fk_CodigoPostal As String = "Fk_CodigoPostal"
            Public Const Fk_OrgaoGestao As String = "Fk_OrgaoGestao"
            Public Const Fk_ServicosAdm As String = "Fk_ServicosAdm"
            Public Const Fk_Freguesia As String = "Fk_Freguesia"
            Public Const Fk_Concelho As String = "Fk_Concelho"
            Public Const Fk_Distrito As String = "Fk_Distrito"
            Public Const Nif As String = "Nif"
            Public Const EscolaPrivada As String = "EscolaPrivada"
            Public Const Fk_EscolaMISI As String = "Fk_EscolaMISI"
            Public Const ImprimeFreguesiaNosMapas As String = "ImprimeFreguesiaNosMapas"
            Public Const LocalidadeImpressao As String = "LocalidadeImpressao"
        End Class

    End Class

End Namespace
