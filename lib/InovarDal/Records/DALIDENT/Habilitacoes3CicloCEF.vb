' Record class of the table Habilitacoes3CicloCEF (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class Habilitacoes3CicloCEF
        Inherits ActiveRecord(Of Habilitacoes3CicloCEF)

        ''' <summary>
        ''' Maps one row of the Habilitacoes3CicloCEF table onto a SubSonic ActiveRecord, with an
        ''' integer key and nineteen further columns of text, Boolean, Decimal, integer and date
        ''' types, among them the integer Fk_Aluno. The shared Schema property builds this column
        ''' list once and stores it in this field. GetSchema hands it to the base class, which loads
        ''' and saves rows against that description. Instance properties go through GetColumnValue
        ''' and SetColumnValue using names from Columns, while the static ...Column properties ask
        ''' Schema for the same column by literal name. The DbType given to each AddColumn call has
        ''' to agree with the .NET type its property requests.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Starts an unsaved record; values set before saving go into a new row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose Pk_Habilitacoes3CicloCEF equals keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row by any column; for example, passing Columns.Fk_Aluno and 42 loads a row
        ''' whose Fk_Aluno is 42.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The first access to Schema, whether from an instance or from a static ...Column
                ' property, creates the table; every later access returns the stored one.
                If _schema Is Nothing Then
                    ' Each of the three record classes here passes "Identificacao" as the second
                    ' constructor argument, next to its own table name.
                    Dim t As New TableSchema.Table("Habilitacoes3CicloCEF", "Identificacao")
                    ' The key column is the only one in this table given the two extra True
                    ' arguments.
                    t.AddColumn("Pk_Habilitacoes3CicloCEF", DbType.Int32, True, True)
                    t.AddColumn("AreaExperienciasDesenvolvidasPIT", DbType.String)
                    ' This is one of three Boolean columns, together with PasseJovemCertificado
                    ' and PasseJovemDiploma, and each of their properties is typed Boolean to
                    ' match.
                    t.AddColumn("CertificadoDiplomaDL54", DbType.Boolean)
                    ' The two CodigoDocumento columns are text, while the NumeroDocumento columns
                    ' below are Int32, so a code may hold characters that a number cannot.
                    t.AddColumn("CodigoDocumentoCertificado", DbType.String)
                    t.AddColumn("CodigoDocumentoDiploma", DbType.String)
                    ' This is the only date column; DbType.DateTime corresponds to the VB Date
                    ' type used by the DataDiploma property.
                    t.AddColumn("DataDiploma", DbType.DateTime)
                    ' Ect, the three Media columns and Paf are Decimal, so their values keep exact
                    ' decimal digits instead of taking on the binary rounding of floating-point
                    ' types.
                    t.AddColumn("Ect", DbType.Decimal)
                    t.AddColumn("Fk_Aluno", DbType.Int32)
                    ' Folha and Livro are Int32, like the two NumeroDocumento columns, and their
                    ' properties are typed Integer.
                    t.AddColumn("Folha", DbType.Int32)
                    t.AddColumn("LinkCertificado", DbType.String)
                    t.AddColumn("LinkDiploma", DbType.String)
                    t.AddColumn("Livro", DbType.Int32)
                    t.AddColumn("MediaCientifica", DbType.Decimal)
                    t.AddColumn("MediaSociocultural", DbType.Decimal)
                    t.AddColumn("MediaTecnologica", DbType.Decimal)
                    t.AddColumn("NumeroDocumentoCertificado", DbType.Int32)
                    t.AddColumn("NumeroDocumentoDiploma", DbType.Int32)
                    t.AddColumn("Paf", DbType.Decimal)
                    t.AddColumn("PasseJovemCertificado", DbType.Boolean)
                    t.AddColumn("PasseJovemDiploma", DbType.Boolean)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Returns the shared cached table, so the base class and the static column accessors work
        ''' from one definition.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Typed access to the key; the value is held in the base class's column store, and this
        ''' class keeps no field of its own for it.
        ''' </summary>
        Public Property Pk_Habilitacoes3CicloCEF As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes3CicloCEF)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Habilitacoes3CicloCEF, value)
            End Set
        End Property

        ''' <summary>
        ''' Shared accessor for the key column's metadata, usable without an instance; reading it
        ''' triggers the Schema build if that has not yet happened.
        ''' </summary>
        Public Shared ReadOnly Property Pk_Habilitacoes3CicloCEFColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Habilitacoes3CicloCEF")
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

        ''' <summary>
        ''' The flag is read through GetColumnValue(Of Boolean). Changing this property's type
        ''' without changing DbType.Boolean in Schema would make the two disagree.
        ''' </summary>
        Public Property CertificadoDiplomaDL54 As Boolean
            Get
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

        ''' <summary>
        ''' Exposed as Date, which is System.DateTime, matching the DbType.DateTime declared for
        ''' this column.
        ''' </summary>
        Public Property DataDiploma As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataDiploma)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataDiploma, value)
            End Set
        End Property

        Public Shared ReadOnly Property DataDiplomaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DataDiploma")
            End Get
        End Property

        ''' <summary>
        ''' Read as Decimal to match the DbType.Decimal declaration. The setter passes the Decimal
        ''' value on to SetColumnValue as it stands.
        ''' </summary>
        Public Property Ect As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.Ect)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.Ect, value)
            End Set
        End Property

        Public Shared ReadOnly Property EctColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Ect")
            End Get
        End Property

        ''' <summary>
        ''' This integer column is typed to match DbType.Int32 in Schema, and it is loaded and saved
        ''' like any other column value.
        ''' </summary>
        Public Property Fk_Aluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Aluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Aluno, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_AlunoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Aluno")
            End Get
        End Property

        Public Property Folha As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Folha)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Folha, value)
            End Set
        End Property

        Public Shared ReadOnly Property FolhaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Folha")
            End Get
        End Property

        ''' <summary>
        ''' The link columns are plain text, and nothing in this class checks their format before
        ''' storing them.
        ''' </summary>
        Public Property LinkCertificado As String
            Get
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

        Public Property Livro As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Livro)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Livro, value)
            End Set
        End Property

        Public Shared ReadOnly Property LivroColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Livro")
            End Get
        End Property

        ''' <summary>
        ''' This is one of the three Media Decimal columns; each follows the same getter/setter
        ''' pattern with its own constant from Columns.
        ''' </summary>
        Public Property MediaCientifica As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.MediaCientifica)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaCientifica, value)
            End Set
        End Property

        Public Shared ReadOnly Property MediaCientificaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaCientifica")
            End Get
        End Property

        Public Property MediaSociocultural As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.MediaSociocultural)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaSociocultural, value)
            End Set
        End Property

        Public Shared ReadOnly Property MediaSocioculturalColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaSociocultural")
            End Get
        End Property

        Public Property MediaTecnologica As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.MediaTecnologica)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaTecnologica, value)
            End Set
        End Property

        Public Shared ReadOnly Property MediaTecnologicaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaTecnologica")
            End Get
        End Property

        ''' <summary>
        ''' Integer document number, kept separate from the text CodigoDocumentoCertificado column.
        ''' </summary>
        Public Property NumeroDocumentoCertificado As Integer
            Get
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

        ''' <summary>
        ''' Decimal column like Ect; the getter requests Decimal, matching its DbType.
        ''' </summary>
        Public Property Paf As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.Paf)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.Paf, value)
            End Set
        End Property

        Public Shared ReadOnly Property PafColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Paf")
            End Get
        End Property

        Public Property PasseJovemCertificado As Boolean
            Get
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

        ''' <summary>
        ''' This is the last property pair. Like every pair above, the instance property uses the
        ''' constant and the shared accessor uses the literal column name.
        ''' </summary>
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

        ''' <summary>
        ''' These constants list the twenty column names in the same order as the AddColumn calls.
        ''' Each must equal the literal used in Schema and in its ...Column accessor, or the
        ''' property and the metadata lookup would name different columns.
        ''' </summary>
        Public NotInheritable Class Columns
            Public Const Pk_Habilitacoes3CicloCEF As String = "Pk_Habilitacoes3CicloCEF"
            Public Const AreaExperienciasDesenvolvidasPIT As String = "AreaExperienciasDesenvolvidasPIT"
            Public Const CertificadoDiplomaDL54 As String = "CertificadoDiplomaDL54"
            Public Const CodigoDocumentoCertificado As String = "CodigoDocumentoCertificado"
            Public Const CodigoDocumentoDiploma As String = "CodigoDocumentoDiploma"
            Public Const DataDiploma As String = "DataDiploma"
            Public Const Ect As String = "Ect"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const Folha As String = "Folha"
            Public Const LinkCertificado As String = "LinkCertificado"
            Public Const LinkDiploma As String = "LinkDiploma"
            Public Const Livro As String = "Livro"
            Public Const MediaCientifica As String = "MediaCientifica"
            Public Const MediaSociocultural As String = "MediaSociocultural"
            Public Const MediaTecnologica As String = "MediaTecnologica"
            Public Const NumeroDocumentoCertificado As String = "NumeroDocumentoCertificado"
            Public Const NumeroDocumentoDiploma As String = "NumeroDocumentoDiploma"
            Public Const Paf As String = "Paf"
            Public Const PasseJovemCertificado As String = "PasseJovemCertificado"
            Public Const PasseJovemDiploma As String = "PasseJovemDiploma"
        End Class

    End Class

End Namespace
