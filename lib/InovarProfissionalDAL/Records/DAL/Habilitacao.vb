' Record class of the table Habilitacao (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class Habilitacao
        Inherits ActiveRecord(Of Habilitacao)

        ''' <summary>
        ''' Shared cache of the twenty-four-column definition. It is Nothing until Schema is first
        ''' read, then shared by all Habilitacao instances and the static column lookups.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        Public Sub New()
            ' The blank record is flagged by MarkNew, so the ActiveRecord base inserts it on save
            ' instead of updating an existing row.
            MarkNew()
        End Sub

        Public Sub New(keyID As Object)
            ' keyID is matched against Pk_Habilitacao, the only column Schema registers with the
            ' key arguments.
            LoadByKey(keyID)
        End Sub

        Public Sub New(columnName As String, columnValue As Object)
            ' Loads by one column and value through LoadByParam. Take the name from Columns so it
            ' matches a schema entry exactly.
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Assembled only while _schema is Nothing; each call after the first returns the
                ' stored object unchanged.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("Habilitacao", "Profissional")
                    ' Pk_Habilitacao alone gets the extra True, True arguments. The remaining
                    ' twenty-three columns are registered by name and DbType only.
                    t.AddColumn("Pk_Habilitacao", DbType.Int32, True, True)
                    ' AnoLectivoConclusao is registered as String rather than a number, so its
                    ' property returns text as held in the column.
                    t.AddColumn("AnoLectivoConclusao", DbType.String)
                    t.AddColumn("AreaExperienciasDesenvolvidasPIT", DbType.String)
                    ' The three Boolean columns (CertificadoDiplomaDL54 and the two PasseJovem
                    ' columns) have no HasValue companion, so their True or False getters are the
                    ' only view of them.
                    t.AddColumn("CertificadoDiplomaDL54", DbType.Boolean)
                    t.AddColumn("CodigoDocumentoCertificado", DbType.String)
                    t.AddColumn("CodigoDocumentoDiploma", DbType.String)
                    ' DataCartaCurso is the only DateTime column. Date is a value type in Visual
                    ' Basic, which is why DataCartaCursoHasValue exists below.
                    t.AddColumn("DataCartaCurso", DbType.DateTime)
                    ' Fct is the first of eight Decimal columns. Those eight plus the date column
                    ' are exactly the nine that get a HasValue property.
                    t.AddColumn("Fct", DbType.Decimal)
                    ' Fk_Matricula is a plain Int32 with no HasValue check, unlike the Decimal and
                    ' date columns.
                    t.AddColumn("Fk_Matricula", DbType.Int32)
                    t.AddColumn("LinkCertificado", DbType.String)
                    t.AddColumn("LinkDiploma", DbType.String)
                    t.AddColumn("Mcd", DbType.Decimal)
                    ' Mcd, MediaAcessoES and MediaCurso each have a separate ..._139 column.
                    ' MediaAcessoES_DecLei139 is spelled with "Dec" where the other two use "DEC",
                    ' and every lookup must repeat each spelling exactly.
                    t.AddColumn("Mcd_DECLei139", DbType.Decimal)
                    t.AddColumn("MediaAcessoES", DbType.Decimal)
                    t.AddColumn("MediaAcessoES_DecLei139", DbType.Decimal)
                    t.AddColumn("MediaCurso", DbType.Decimal)
                    t.AddColumn("MediaCurso_DECLei139", DbType.Decimal)
                    ' Both document-number columns are Int32 and, like Fk_Matricula, have no
                    ' HasValue companion.
                    t.AddColumn("NumeroDocumentoCertificado", DbType.Int32)
                    t.AddColumn("NumeroDocumentoDiploma", DbType.Int32)
                    t.AddColumn("Pap", DbType.Decimal)
                    t.AddColumn("PasseJovemCertificado", DbType.Boolean)
                    t.AddColumn("PasseJovemDiploma", DbType.Boolean)
                    ' TermoFolha and TermoLivro close the list as String columns, so there are
                    ' nine String columns in total, counting AnoLectivoConclusao.
                    t.AddColumn("TermoFolha", DbType.String)
                    t.AddColumn("TermoLivro", DbType.String)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        Public Overrides Function GetSchema() As TableSchema.Table
            ' The ActiveRecord base takes its metadata from here and so sees the same shared
            ' object as Schema.
            Return Schema
        End Function

        Public Property Pk_Habilitacao As Integer
            Get
                ' Reads the key through its Columns constant. A rename must update the constant,
                ' the AddColumn call and the ...Column literal together.
                Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Habilitacao, value)
            End Set
        End Property

        Public Shared ReadOnly Property Pk_HabilitacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Habilitacao")
            End Get
        End Property

        Public Property AnoLectivoConclusao As String
            Get
                ' String getters such as this one have no HasValue partner, because String can
                ' itself hold Nothing.
                Return GetColumnValue(Of String)(Columns.AnoLectivoConclusao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.AnoLectivoConclusao, value)
            End Set
        End Property

        Public Shared ReadOnly Property AnoLectivoConclusaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AnoLectivoConclusao")
            End Get
        End Property

        Public Property AreaExperienciasDesenvolvidasPIT As String
            Get
                Return GetColumnValue(Of String)(Columns.AreaExperienciasDesenvolvidasPIT)
            End Get
            Set(value As String)
                SetColumnValue(Columns.AreaExperienciasDesenvolvidasPIT, value)
            End Set
        End Property

        Public Shared ReadOnly Property AreaExperienciasDesenvolvidasPITColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AreaExperienciasDesenvolvidasPIT")
            End Get
        End Property

        Public Property CertificadoDiplomaDL54 As Boolean
            Get
                ' A Boolean getter can only give True or False, and no companion here reports
                ' whether the column is set.
                Return GetColumnValue(Of Boolean)(Columns.CertificadoDiplomaDL54)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.CertificadoDiplomaDL54, value)
            End Set
        End Property

        Public Shared ReadOnly Property CertificadoDiplomaDL54Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CertificadoDiplomaDL54")
            End Get
        End Property

        Public Property CodigoDocumentoCertificado As String
            Get
                Return GetColumnValue(Of String)(Columns.CodigoDocumentoCertificado)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodigoDocumentoCertificado, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodigoDocumentoCertificadoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CodigoDocumentoCertificado")
            End Get
        End Property

        Public Property CodigoDocumentoDiploma As String
            Get
                Return GetColumnValue(Of String)(Columns.CodigoDocumentoDiploma)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodigoDocumentoDiploma, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodigoDocumentoDiplomaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CodigoDocumentoDiploma")
            End Get
        End Property

        Public Property DataCartaCurso As Date
            Get
                ' Date is a value type, so the getter cannot return Nothing. Check
                ' DataCartaCursoHasValue to know whether a date is stored.
                Return GetColumnValue(Of Date)(Columns.DataCartaCurso)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataCartaCurso, value)
            End Set
        End Property

        Public ReadOnly Property DataCartaCursoHasValue As Boolean
            Get
                ' Returns HasColumnValue for DataCartaCurso, using the same call pattern as the
                ' eight Decimal companions that follow.
                Return HasColumnValue(Columns.DataCartaCurso)
            End Get
        End Property

        Public Shared ReadOnly Property DataCartaCursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataCartaCurso")
            End Get
        End Property

        Public Property Fct As Decimal
            Get
                ' Decimal cannot be Nothing, so FctHasValue is how callers tell an unset column
                ' apart from any stored amount.
                Return GetColumnValue(Of Decimal)(Columns.Fct)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.Fct, value)
            End Set
        End Property

        Public ReadOnly Property FctHasValue As Boolean
            Get
                ' Every HasValue property in this class passes its own Columns constant to
                ' HasColumnValue and does nothing else.
                Return HasColumnValue(Columns.Fct)
            End Get
        End Property

        Public Shared ReadOnly Property FctColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fct")
            End Get
        End Property

        Public Property Fk_Matricula As Integer
            Get
                ' An Integer foreign key with no HasValue companion; the getter is the only way to
                ' read it.
                Return GetColumnValue(Of Integer)(Columns.Fk_Matricula)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Matricula, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_MatriculaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Matricula")
            End Get
        End Property

        Public Property LinkCertificado As String
            Get
                ' LinkCertificado and LinkDiploma are separate String columns, each read and
                ' written independently by name.
                Return GetColumnValue(Of String)(Columns.LinkCertificado)
            End Get
            Set(value As String)
                SetColumnValue(Columns.LinkCertificado, value)
            End Set
        End Property

        Public Shared ReadOnly Property LinkCertificadoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("LinkCertificado")
            End Get
        End Property

        Public Property LinkDiploma As String
            Get
                Return GetColumnValue(Of String)(Columns.LinkDiploma)
            End Get
            Set(value As String)
                SetColumnValue(Columns.LinkDiploma, value)
            End Set
        End Property

        Public Shared ReadOnly Property LinkDiplomaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("LinkDiploma")
            End Get
        End Property

        Public Property Mcd As Decimal
            Get
                ' Mcd and Mcd_DECLei139 are separate columns with separate properties, and nothing
                ' in this class derives one from the other.
                Return GetColumnValue(Of Decimal)(Columns.Mcd)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.Mcd, value)
            End Set
        End Property

        Public ReadOnly Property McdHasValue As Boolean
            Get
                ' Reports whether Mcd is set, which the Decimal getter alone cannot express.
                Return HasColumnValue(Columns.Mcd)
            End Get
        End Property

        Public Shared ReadOnly Property McdColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Mcd")
            End Get
        End Property

        Public Property Mcd_DECLei139 As Decimal
            Get
                ' The constant used here is spelled "DECLei139"; it must match the AddColumn name
                ' and the literal in Mcd_DECLei139Column.
                Return GetColumnValue(Of Decimal)(Columns.Mcd_DECLei139)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.Mcd_DECLei139, value)
            End Set
        End Property

        Public ReadOnly Property Mcd_DECLei139HasValue As Boolean
            Get
                ' Presence check for Mcd_DECLei139, separate from the one for Mcd.
                Return HasColumnValue(Columns.Mcd_DECLei139)
            End Get
        End Property

        Public Shared ReadOnly Property Mcd_DECLei139Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Mcd_DECLei139")
            End Get
        End Property

        Public Property MediaAcessoES As Decimal
            Get
                ' Same Decimal pattern as Mcd: the getter reads by constant, and
                ' MediaAcessoESHasValue reports presence.
                Return GetColumnValue(Of Decimal)(Columns.MediaAcessoES)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaAcessoES, value)
            End Set
        End Property

        Public ReadOnly Property MediaAcessoESHasValue As Boolean
            Get
                Return HasColumnValue(Columns.MediaAcessoES)
            End Get
        End Property

        Public Shared ReadOnly Property MediaAcessoESColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaAcessoES")
            End Get
        End Property

        Public Property MediaAcessoES_DecLei139 As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.MediaAcessoES_DecLei139)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaAcessoES_DecLei139, value)
            End Set
        End Property

        Public ReadOnly Property MediaAcessoES_DecLei139HasValue As Boolean
            Get
                ' Presence check for MediaAcessoES_DecLei139, using the same mixed-case constant.
                Return HasColumnValue(Columns.MediaAcessoES_DecLei139)
            End Get
        End Property

        Public Shared ReadOnly Property MediaAcessoES_DecLei139Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaAcessoES_DecLei139")
            End Get
        End Property

        Public Property MediaCurso As Decimal
            Get
                ' MediaCurso follows the same Decimal pattern, with its own ..._DECLei139
                ' counterpart stored in a separate column.
                Return GetColumnValue(Of Decimal)(Columns.MediaCurso)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaCurso, value)
            End Set
        End Property

        Public ReadOnly Property MediaCursoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.MediaCurso)
            End Get
        End Property

        Public Shared ReadOnly Property MediaCursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaCurso")
            End Get
        End Property

        Public Property MediaCurso_DECLei139 As Decimal
            Get
                ' The last of the ..._139 columns; it uses the "DECLei139" spelling like
                ' Mcd_DECLei139.
                Return GetColumnValue(Of Decimal)(Columns.MediaCurso_DECLei139)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaCurso_DECLei139, value)
            End Set
        End Property

        Public ReadOnly Property MediaCurso_DECLei139HasValue As Boolean
            Get
                Return HasColumnValue(Columns.MediaCurso_DECLei139)
            End Get
        End Property

        Public Shared ReadOnly Property MediaCurso_DECLei139Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaCurso_DECLei139")
            End Get
        End Property

        Public Property NumeroDocumentoCertificado As Integer
            Get
                ' An Integer document number without a presence check, so an unset column cannot
                ' be distinguished through this property alone.
                Return GetColumnValue(Of Integer)(Columns.NumeroDocumentoCertificado)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroDocumentoCertificado, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroDocumentoCertificadoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroDocumentoCertificado")
            End Get
        End Property

        Public Property NumeroDocumentoDiploma As Integer
            Get
                ' Same as NumeroDocumentoCertificado: an Integer read with no HasValue companion.
                Return GetColumnValue(Of Integer)(Columns.NumeroDocumentoDiploma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroDocumentoDiploma, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroDocumentoDiplomaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroDocumentoDiploma")
            End Get
        End Property

        Public Property Pap As Decimal
            Get
                ' Pap is the eighth and last Decimal column, and it also has a HasValue companion.
                Return GetColumnValue(Of Decimal)(Columns.Pap)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.Pap, value)
            End Set
        End Property

        Public ReadOnly Property PapHasValue As Boolean
            Get
                ' Returns HasColumnValue for Pap, the last of the nine presence checks in this
                ' class.
                Return HasColumnValue(Columns.Pap)
            End Get
        End Property

        Public Shared ReadOnly Property PapColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pap")
            End Get
        End Property

        Public Property PasseJovemCertificado As Boolean
            Get
                ' The PasseJovem columns are Booleans without presence checks; reading one gives
                ' only True or False.
                Return GetColumnValue(Of Boolean)(Columns.PasseJovemCertificado)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.PasseJovemCertificado, value)
            End Set
        End Property

        Public Shared ReadOnly Property PasseJovemCertificadoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PasseJovemCertificado")
            End Get
        End Property

        Public Property PasseJovemDiploma As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.PasseJovemDiploma)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.PasseJovemDiploma, value)
            End Set
        End Property

        Public Shared ReadOnly Property PasseJovemDiplomaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PasseJovemDiploma")
            End Get
        End Property

        Public Property TermoFolha As String
            Get
                ' TermoFolha and TermoLivro are plain String columns read and written by name.
                Return GetColumnValue(Of String)(Columns.TermoFolha)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TermoFolha, value)
            End Set
        End Property

        Public Shared ReadOnly Property TermoFolhaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TermoFolha")
            End Get
        End Property

        Public Property TermoLivro As String
            Get
                Return GetColumnValue(Of String)(Columns.TermoLivro)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TermoLivro, value)
            End Set
        End Property

        Public Shared ReadOnly Property TermoLivroColumn As TableSchema.TableColumn
            Get
                ' The literal must equal the AddColumn name for TermoLivro, since GetColumn finds
                ' the definition by that string.
                Return Schema.GetColumn("TermoLivro")
            End Get
        End Property

        ''' <summary>
        ''' Twenty-four constants, one for each AddColumn call in Schema. Apart from Pk_Habilitacao
        ''' first, they are listed alphabetically, while Schema and the properties use the same
        ''' order.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Habilitacao As String = "Pk_Habilitacao"
            Public Const AnoLectivoConclusao As String = "AnoLectivoConclusao"
            Public Const AreaExperienciasDesenvolvidasPIT As String = "AreaExperienciasDesenvolvidasPIT"
            Public Const CertificadoDiplomaDL54 As String = "CertificadoDiplomaDL54"
            Public Const CodigoDocumentoCertificado As String = "CodigoDocumentoCertificado"
            Public Const CodigoDocumentoDiploma As String = "CodigoDocumentoDiploma"
            Public Const DataCartaCurso As String = "DataCartaCurso"
            Public Const Fct As String = "Fct"
            Public Const Fk_Matricula As String = "Fk_Matricula"
            Public Const LinkCertificado As String = "LinkCertificado"
            Public Const LinkDiploma As String = "LinkDiploma"
            Public Const Mcd As String = "Mcd"
            Public Const Mcd_DECLei139 As String = "Mcd_DECLei139"
            Public Const MediaAcessoES As String = "MediaAcessoES"
            ''' <summary>
            ''' Keep the "DecLei139" spelling here; changing its case in only one place would make
            ''' the name differ from the one the schema registers.
            ''' </summary>
            Public Const MediaAcessoES_DecLei139 As String = "MediaAcessoES_DecLei139"
            Public Const MediaCurso As String = "MediaCurso"
            Public Const MediaCurso_DECLei139 As String = "MediaCurso_DECLei139"
            Public Const NumeroDocumentoCertificado As String = "NumeroDocumentoCertificado"
            Public Const NumeroDocumentoDiploma As String = "NumeroDocumentoDiploma"
            Public Const Pap As String = "Pap"
            Public Const PasseJovemCertificado As String = "PasseJovemCertificado"
            Public Const PasseJovemDiploma As String = "PasseJovemDiploma"
            Public Const TermoFolha As String = "TermoFolha"
            Public Const TermoLivro As String = "TermoLivro"
        End Class

    End Class

End Namespace
