' Record class of the table HabilitacoesSecundario (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALIDENT
    <Serializable>
    Public Partial Class HabilitacoesSecundario
        Inherits ActiveRecord(Of HabilitacoesSecundario)

        ''' <summary>
        ''' Shared cache of the table description. It starts as Nothing and is filled on the first
        ''' read of Schema. After that, every instance, GetSchema and every shared *Column property
        ''' reuse it, and nothing in this class resets it.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Creates an empty record and calls MarkNew, so the ActiveRecord base regards it as not
        ''' yet stored; column values are then set through the typed properties.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the row whose key matches keyID through LoadByKey. The key is
        ''' Pk_HabilitacoesSecundario, the only column declared with the two extra True flags in
        ''' Schema.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads a row matched on one named column through LoadByParam. Taking the name from
        ''' Columns, for example Columns.Fk_Aluno, keeps the string identical to the one registered
        ''' in Schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Describes the table once: a TableSchema.Table named HabilitacoesSecundario with
        ''' "Identificacao" as its second argument, followed by ten AddColumn calls. Each DbType
        ''' matches the type its property reads, such as Int32 for Integer and Decimal for Decimal.
        ''' </summary>
        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' The new table is stored in _schema only after every AddColumn has run, so once
                ' _schema is not Nothing it holds the full column list.
                If _schema Is Nothing Then
                    Dim t As New TableSchema.Table("HabilitacoesSecundario", "Identificacao")
                    ' The key column is the only one given the two extra True flags. Its getter
                    ' reads Integer, so DbType.Int32 here and the Integer property type must be
                    ' changed together.
                    t.AddColumn("Pk_HabilitacoesSecundario", DbType.Int32, True, True)
                    t.AddColumn("Activo", DbType.Boolean)
                    t.AddColumn("CodigoInternoCurso", DbType.String)
                    t.AddColumn("Fk_Aluno", DbType.Int32)
                    t.AddColumn("Fk_Curriculo", DbType.Int32)
                    ' Media, MediaDeAcessoSemEF, MediaSemEF and Pat are declared Decimal, a
                    ' base-10 type, so a value such as 14.55 is held exactly rather than as a
                    ' binary approximation.
                    t.AddColumn("Media", DbType.Decimal)
                    t.AddColumn("MediaDeAcessoSemEF", DbType.Decimal)
                    t.AddColumn("MediaSemEF", DbType.Decimal)
                    t.AddColumn("NomeCurriculo", DbType.String)
                    t.AddColumn("Pat", DbType.Decimal)
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Override through which the ActiveRecord base obtains the table description. Returning
        ''' the shared Schema means base-class loading and saving use the same column list as the
        ''' typed properties.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Each typed property stores nothing itself. The getter calls GetColumnValue with the
        ''' expected type and the setter calls SetColumnValue, both keyed by the constant from
        ''' Columns, so the value lives in the base record.
        ''' </summary>
        Public Property Pk_HabilitacoesSecundario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesSecundario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_HabilitacoesSecundario, value)
            End Set
        End Property

        ''' <summary>
        ''' Shared lookup of the column description by its literal name rather than by the Columns
        ''' constant. Reading it builds Schema first if no other member has done so yet.
        ''' </summary>
        Public Shared ReadOnly Property Pk_HabilitacoesSecundarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_HabilitacoesSecundario")
            End Get
        End Property

        ''' <summary>
        ''' No column in this class has a HasValue companion property, unlike several columns of
        ''' IdentAluno, so Activo and the numeric properties expose only the typed value.
        ''' </summary>
        Public Property Activo As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Activo)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Activo, value)
            End Set
        End Property

        Public Shared ReadOnly Property ActivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Activo")
            End Get
        End Property

        Public Property CodigoInternoCurso As String
            Get
                Return GetColumnValue(Of String)(Columns.CodigoInternoCurso)
            End Get
            Set(value As String)
                SetColumnValue(Columns.CodigoInternoCurso, value)
            End Set
        End Property

        Public Shared ReadOnly Property CodigoInternoCursoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CodigoInternoCurso")
            End Get
        End Property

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

        Public Property Fk_Curriculo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Curriculo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Curriculo, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_CurriculoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Curriculo")
            End Get
        End Property

        Public Property Media As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.Media)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.Media, value)
            End Set
        End Property

        Public Shared ReadOnly Property MediaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Media")
            End Get
        End Property

        Public Property MediaDeAcessoSemEF As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.MediaDeAcessoSemEF)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaDeAcessoSemEF, value)
            End Set
        End Property

        Public Shared ReadOnly Property MediaDeAcessoSemEFColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaDeAcessoSemEF")
            End Get
        End Property

        Public Property MediaSemEF As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.MediaSemEF)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.MediaSemEF, value)
            End Set
        End Property

        Public Shared ReadOnly Property MediaSemEFColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MediaSemEF")
            End Get
        End Property

        Public Property NomeCurriculo As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeCurriculo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeCurriculo, value)
            End Set
        End Property

        Public Shared ReadOnly Property NomeCurriculoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NomeCurriculo")
            End Get
        End Property

        Public Property Pat As Decimal
            Get
                Return GetColumnValue(Of Decimal)(Columns.Pat)
            End Get
            Set(value As Decimal)
                SetColumnValue(Columns.Pat, value)
            End Set
        End Property

        Public Shared ReadOnly Property PatColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pat")
            End Get
        End Property

        ''' <summary>
        ''' Column-name constants used by every getter and setter. A renamed column must be changed
        ''' in three separate places: its AddColumn call, its constant here and the literal in its
        ''' *Column property.
        ''' </summary>
        Public NotInheritable Class Columns
            ''' <summary>
            ''' These are VB Const strings, which the compiler copies into each calling assembly, so
            ''' callers that use a changed constant must be rebuilt to see the new name.
            ''' </summary>
            Public Const Pk_HabilitacoesSecundario As String = "Pk_HabilitacoesSecundario"
            Public Const Activo As String = "Activo"
            Public Const CodigoInternoCurso As String = "CodigoInternoCurso"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const Fk_Curriculo As String = "Fk_Curriculo"
            Public Const Media As String = "Media"
            Public Const MediaDeAcessoSemEF As String = "MediaDeAcessoSemEF"
            Public Const MediaSemEF As String = "MediaSemEF"
            Public Const NomeCurriculo As String = "NomeCurriculo"
            Public Const Pat As String = "Pat"
        End Class

    End Class

    <Serializable>
    Public Partial Class HabilitacoesSecundarioCollection
        Inherits ActiveList(Of HabilitacoesSecundario, HabilitacoesSecundarioCollection)
    End Class

End Namespace
