' Record class of the table Escola (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class Escola
        Inherits ActiveRecord(Of Escola)

        ''' <summary>
        ''' Shared cache of the Escola table layout. It starts as Nothing, is filled by the first
        ''' read of Schema, and is then shared by every instance and every shared Column property.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Marks the record as new so that saving it inserts a row; no database read happens here.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_Escola equals keyID, using the key column flagged in Schema.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by a column name and value; a constant from Columns keeps the name in line
        ''' with Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' This block runs only while _schema is Nothing. Its thirty-two AddColumn
                    ' calls define every column the typed properties below read and write.
                    Dim t As New TableSchema.Table("Escola", "Identificacao")
                    ' Only the key column is added with the two True flags; all the others pass
                    ' just a name and a DbType.
                    t.AddColumn("Pk_Escola", DbType.Int32, True, True)
                    ' AnoInicialSemestres and UsaSemestres are separate columns, an Int32 and a
                    ' Boolean, and nothing in this class links one to the other.
                    t.AddColumn("AnoInicialSemestres", DbType.Int32)
                    t.AddColumn("CodCliente", DbType.String)
                    t.AddColumn("CodigoEscola", DbType.String)
                    t.AddColumn("CodigoMunicipio", DbType.String)
                    t.AddColumn("Email", DbType.String)
                    t.AddColumn("EscolaE360", DbType.Boolean)
                    t.AddColumn("Fax", DbType.String)
                    ' The nine Fk_ columns are all Int32; this class stores them as plain numbers
                    ' and loads no related records.
                    t.AddColumn("Fk_CodigoPostal", DbType.Int32)
                    t.AddColumn("Fk_Concelho", DbType.Int32)
                    t.AddColumn("Fk_Distrito", DbType.Int32)
                    t.AddColumn("Fk_Dre", DbType.Int32)
                    t.AddColumn("Fk_Freguesia", DbType.Int32)
                    t.AddColumn("Fk_OrgaoGestao", DbType.Int32)
                    t.AddColumn("Fk_Provincia", DbType.Int32)
                    t.AddColumn("Fk_ServicosAdm", DbType.Int32)
                    t.AddColumn("Fk_TipoContratoME", DbType.Int32)
                    t.AddColumn("LocalidadeImpressao", DbType.String)
                    t.AddColumn("Morada", DbType.String)
                    ' Nif and NumeroDocIdent are Int32, so each holds at most 2,147,483,647. A
                    ' nine-digit value like 500000000 fits; any value above that limit does not.
                    t.AddColumn("Nif", DbType.Int32)
                    t.AddColumn("NomeEscola", DbType.String)
                    t.AddColumn("NomeImpressao", DbType.String)
                    t.AddColumn("NomeOrgaoGestao", DbType.String)
                    t.AddColumn("NomeServicosAdm", DbType.String)
                    t.AddColumn("NumeroDocIdent", DbType.Int32)
                    t.AddColumn("Telefone", DbType.String)
                    t.AddColumn("Telemovel", DbType.String)
                    ' TipoDocIdent is stored as text, while NumeroDocIdent beside it is an Int32
                    ' and ValidadeDocIdent below is a DateTime.
                    t.AddColumn("TipoDocIdent", DbType.String)
                    t.AddColumn("TipoOrgaoGestao", DbType.String)
                    t.AddColumn("TipoServicoAdministrativo", DbType.String)
                    t.AddColumn("UsaSemestres", DbType.Boolean)
                    ' This is the only DateTime column in Escola, and its property has no HasValue
                    ' companion.
                    t.AddColumn("ValidadeDocIdent", DbType.DateTime)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Returning the cached Schema lets the base ActiveRecord load and save Escola rows with
        ''' the column list defined above.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Integer access to the key column through the name held in Columns.Pk_Escola.
        ''' </summary>
        Public Property Pk_Escola As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Escola, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_EscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Escola")
            End Get
        End Property

        ''' <summary>
        ''' No HasValue companion exists for this Integer, so the class exposes only the typed
        ''' value.
        ''' </summary>
        Public Property AnoInicialSemestres As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.AnoInicialSemestres)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.AnoInicialSemestres, value)
            End Set
        End Property

        Public Shared ReadOnly Property AnoInicialSemestresColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AnoInicialSemestres")
            End Get
        End Property

        ''' <summary>
        ''' String columns are read and written by name, with the value passed through as given;
        ''' this class does no trimming or format checks.
        ''' </summary>
        Public Property CodCliente As String
            Get
                Return GetColumnValue(Of String)(Columns.CodCliente)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodCliente, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodClienteColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CodCliente")
            End Get
        End Property

        Public Property CodigoEscola As String
            Get
                Return GetColumnValue(Of String)(Columns.CodigoEscola)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodigoEscola, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodigoEscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CodigoEscola")
            End Get
        End Property

        Public Property CodigoMunicipio As String
            Get
                Return GetColumnValue(Of String)(Columns.CodigoMunicipio)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodigoMunicipio, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodigoMunicipioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CodigoMunicipio")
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
        ''' Reads and writes the EscolaE360 column as a Boolean through the same GetColumnValue and
        ''' SetColumnValue pair as every other property.
        ''' </summary>
        Public Property EscolaE360 As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EscolaE360)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EscolaE360, value)
            End Set
        End Property

        Public Shared ReadOnly Property EscolaE360Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EscolaE360")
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

        ''' <summary>
        ''' Integer cannot be Nothing, so use Fk_CodigoPostalHasValue to tell an empty foreign key
        ''' apart from a stored number.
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
        ''' Asks the base record whether Fk_CodigoPostal holds a value. Of the nine Fk_ columns,
        ''' only CodigoPostal, Concelho, Distrito, Freguesia and TipoContratoME have such a
        ''' companion.
        ''' </summary>
        Public ReadOnly Property Fk_CodigoPostalHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_CodigoPostal)
            End Get
        End Property

        ''' <summary>
        ''' This Shared accessor goes through Schema, so using it in a query before any Escola is
        ''' created still builds the layout first.
        ''' </summary>
        Public Shared ReadOnly Property Fk_CodigoPostalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_CodigoPostal")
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

        ''' <summary>
        ''' Fk_Dre has no HasValue companion, so the class exposes only its Integer value.
        ''' </summary>
        Public Property Fk_Dre As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Dre)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Dre, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_DreColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Dre")
            End Get
        End Property

        Public Property Fk_Freguesia As Integer
            Get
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

        ''' <summary>
        ''' Fk_OrgaoGestao, Fk_Provincia and Fk_ServicosAdm also have no HasValue companion, unlike
        ''' Fk_Concelho and Fk_Freguesia.
        ''' </summary>
        Public Property Fk_OrgaoGestao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_OrgaoGestao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_OrgaoGestao, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_OrgaoGestaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_OrgaoGestao")
            End Get
        End Property

        ''' <summary>
        ''' This Escola property has no HasValue companion, while the Fk_Provincia property of
        ''' EncarregadoEducacao does.
        ''' </summary>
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

        Public Property Fk_ServicosAdm As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ServicosAdm)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ServicosAdm, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_ServicosAdmColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_ServicosAdm")
            End Get
        End Property

        ''' <summary>
        ''' Has a HasValue companion, Fk_TipoContratoMEHasValue, like Fk_CodigoPostal, Fk_Concelho,
        ''' Fk_Distrito and Fk_Freguesia.
        ''' </summary>
        Public Property Fk_TipoContratoME As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_TipoContratoME)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_TipoContratoME, value)
            End Set
        End Property

        Public ReadOnly Property Fk_TipoContratoMEHasValue As Boolean
            Get
                Return HasColumnValue(Columns.Fk_TipoContratoME)
            End Get
        End Property

        Public Shared ReadOnly Property Fk_TipoContratoMEColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_TipoContratoME")
            End Get
        End Property

        ''' <summary>
        ''' LocalidadeImpressao and NomeImpressao are columns separate from Morada and NomeEscola,
        ''' so changing one leaves the others as stored.
        ''' </summary>
        Public Property LocalidadeImpressao As String
            Get
                Return GetColumnValue(Of String)(Columns.LocalidadeImpressao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.LocalidadeImpressao, value)
            End Set
        End Property

        Public Shared ReadOnly Property LocalidadeImpressaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("LocalidadeImpressao")
            End Get
        End Property

        Public Property Morada As String
            Get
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

        ''' <summary>
        ''' Read as Integer, so only values in the Int32 range round-trip through this property.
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
        ''' NomeEscola is one of four name columns here, alongside NomeImpressao, NomeOrgaoGestao
        ''' and NomeServicosAdm, each read and written independently.
        ''' </summary>
        Public Property NomeEscola As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeEscola)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeEscola, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeEscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeEscola")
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

        ''' <summary>
        ''' Integer property over an Int32 column, so values above 2,147,483,647 cannot be set
        ''' through it.
        ''' </summary>
        Public Property NumeroDocIdent As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroDocIdent)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroDocIdent, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroDocIdentColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroDocIdent")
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

        ''' <summary>
        ''' Text column, unlike the Integer NumeroDocIdent; the two are written through separate
        ''' properties.
        ''' </summary>
        Public Property TipoDocIdent As String
            Get
                Return GetColumnValue(Of String)(Columns.TipoDocIdent)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TipoDocIdent, value)
            End Set
        End Property

        Public Shared ReadOnly Property TipoDocIdentColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TipoDocIdent")
            End Get
        End Property

        Public Property TipoOrgaoGestao As String
            Get
                Return GetColumnValue(Of String)(Columns.TipoOrgaoGestao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TipoOrgaoGestao, value)
            End Set
        End Property

        Public Shared ReadOnly Property TipoOrgaoGestaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TipoOrgaoGestao")
            End Get
        End Property

        Public Property TipoServicoAdministrativo As String
            Get
                Return GetColumnValue(Of String)(Columns.TipoServicoAdministrativo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TipoServicoAdministrativo, value)
            End Set
        End Property

        Public Shared ReadOnly Property TipoServicoAdministrativoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TipoServicoAdministrativo")
            End Get
        End Property

        ''' <summary>
        ''' Boolean column that this class does not link to AnoInicialSemestres.
        ''' </summary>
        Public Property UsaSemestres As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaSemestres)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaSemestres, value)
            End Set
        End Property

        Public Shared ReadOnly Property UsaSemestresColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaSemestres")
            End Get
        End Property

        ''' <summary>
        ''' Date is a value type, and this property has no HasValue companion, so an unset
        ''' ValidadeDocIdent cannot be told apart here from a stored date.
        ''' </summary>
        Public Property ValidadeDocIdent As Date
            Get
                Return GetColumnValue(Of Date)(Columns.ValidadeDocIdent)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.ValidadeDocIdent, value)
            End Set
        End Property

        ''' <summary>
        ''' Shared accessor through Schema, for use in queries on ValidadeDocIdent.
        ''' </summary>
        Public Shared ReadOnly Property ValidadeDocIdentColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ValidadeDocIdent")
            End Get
        End Property

        ''' <summary>
        ''' Column-name constants used by the property bodies. Each value must equal the name given
        ''' to AddColumn in Schema, and here every constant's name equals its value.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Escola As String = "Pk_Escola"
            Public Const AnoInicialSemestres As String = "AnoInicialSemestres"
            Public Const CodCliente As String = "CodCliente"
            Public Const CodigoEscola As String = "CodigoEscola"
            Public Const CodigoMunicipio As String = "CodigoMunicipio"
            Public Const Email As String = "Email"
            Public Const EscolaE360 As String = "EscolaE360"
            Public Const Fax As String = "Fax"
            Public Const Fk_CodigoPostal As String = "Fk_CodigoPostal"
            Public Const Fk_Concelho As String = "Fk_Concelho"
            Public Const Fk_Distrito As String = "Fk_Distrito"
            Public Const Fk_Dre As String = "Fk_Dre"
            Public Const Fk_Freguesia As String = "Fk_Freguesia"
            Public Const Fk_OrgaoGestao As String = "Fk_OrgaoGestao"
            Public Const Fk_Provincia As String = "Fk_Provincia"
            Public Const Fk_ServicosAdm As String = "Fk_ServicosAdm"
            Public Const Fk_TipoContratoME As String = "Fk_TipoContratoME"
            Public Const LocalidadeImpressao As String = "LocalidadeImpressao"
            Public Const Morada As String = "Morada"
            Public Const Nif As String = "Nif"
            Public Const NomeEscola As String = "NomeEscola"
            Public Const NomeImpressao As String = "NomeImpressao"
            Public Const NomeOrgaoGestao As String = "NomeOrgaoGestao"
            Public Const NomeServicosAdm As String = "NomeServicosAdm"
            Public Const NumeroDocIdent As String = "NumeroDocIdent"
            Public Const Telefone As String = "Telefone"
            Public Const Telemovel As String = "Telemovel"
            Public Const TipoDocIdent As String = "TipoDocIdent"
            Public Const TipoOrgaoGestao As String = "TipoOrgaoGestao"
            Public Const TipoServicoAdministrativo As String = "TipoServicoAdministrativo"
            Public Const UsaSemestres As String = "UsaSemestres"
            Public Const ValidadeDocIdent As String = "ValidadeDocIdent"
        End Class

    End Class

End Namespace
