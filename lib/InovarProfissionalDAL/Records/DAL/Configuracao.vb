' Record class of the table Configuracao (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarProfissionalDAL.DAL
    <Serializable>
    Public Partial Class Configuracao
        Inherits ActiveRecord(Of Configuracao)

        ''' <summary>
        ''' Shared by all instances of the class. It stays Nothing until Schema is first read, then
        ''' holds the table that Schema built, so GetSchema and every static ...Column property work
        ''' from one column list.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' Starts a record flagged as new by MarkNew, so the ActiveRecord base treats a later save
        ''' as an insert rather than as an update of an existing row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Fills the record from the row whose key equals keyID, through the base class's
        ''' LoadByKey, which works from the table that GetSchema returns. For example, New
        ''' Configuracao(7) reads the row keyed 7.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Fills the record from a row matched on one column instead of the key, through
        ''' LoadByParam. Pass a name from the Columns class so it matches the schema; for example,
        ''' New Configuracao(Configuracao.Columns.Fk_Escola, 5) looks for a row whose Fk_Escola is
        ''' 5.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Builds the table description lazily. The first read creates it and adds all 41 columns
        ''' with their database types, and each later read returns that same object. The names given
        ''' to AddColumn are the ones the Columns constants and the static ...Column properties look
        ''' up, so a column renamed here must be renamed in both of those places too.
        ''' </summary>
        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                If _schema Is Nothing Then
                    ' The table name is what the base class uses for the database table it loads
                    ' and saves; the second argument is passed to TableSchema.Table as given.
                    Dim t As New TableSchema.Table("Configuracao", "Profissional")
                    ' Pk_Configuracao is the only column added with the two extra True arguments;
                    ' every other column below passes just a name and a DbType.
                    t.AddColumn("Pk_Configuracao", DbType.Int32, True, True)
                    t.AddColumn("AnoCurricular123", DbType.Boolean)
                    t.AddColumn("AutorizacaoNotasPeloDT", DbType.Boolean)
                    t.AddColumn("ConfigurarTipoSumario", DbType.Boolean)
                    t.AddColumn("DCMexeAreaAdministrativa", DbType.Boolean)
                    t.AddColumn("DCMexeHabilitacoes", DbType.Boolean)
                    t.AddColumn("DCPodeMexerSumarios", DbType.Boolean)
                    t.AddColumn("DTPodeApagarFaltas", DbType.Boolean)
                    t.AddColumn("DTPodeMarcarFaltas", DbType.Boolean)
                    t.AddColumn("FaltasRecupParaLimiteFaltas", DbType.Boolean)
                    ' Fk_Escola is an Int32 column exposed as a plain Integer property, and unlike
                    ' most columns here it has no ...HasValue companion.
                    t.AddColumn("Fk_Escola", DbType.Int32)
                    t.AddColumn("LimitarSumariosAosTemposModulos", DbType.Boolean)
                    ' LoginSMTP is one of the four String columns, together with PasswSMTP, Smtp
                    ' and WebServiceSIGE3; none of their properties has a ...HasValue companion.
                    t.AddColumn("LoginSMTP", DbType.String)
                    t.AddColumn("MostraLicencaNosRelatorios", DbType.Boolean)
                    t.AddColumn("NotificacaoLimiteFaltas", DbType.Boolean)
                    ' These two Int32 limits and TipoMXPortaria235 below are the Integer columns
                    ' whose properties come with a ...HasValue companion, which lets callers tell
                    ' a stored 0 from no value.
                    t.AddColumn("NumeroMaximoDiasParaFazerSumario", DbType.Int32)
                    t.AddColumn("NumeroMaximoMinutosParaFazerSumario", DbType.Int32)
                    t.AddColumn("NumeroNaPautaProcesso", DbType.Boolean)
                    t.AddColumn("OrdemNaturalModulos", DbType.Boolean)
                    t.AddColumn("OrdemPautasAlfabetica", DbType.Boolean)
                    t.AddColumn("PasswSMTP", DbType.String)
                    ' Registered as Int32 like the other numeric columns, but its property reads
                    ' and writes Integer?, so callers handle the value as nullable instead of
                    ' checking a ...HasValue companion.
                    t.AddColumn("PortaSMTP", DbType.Int32)
                    t.AddColumn("ProfessorPodeApagarFaltas", DbType.Boolean)
                    t.AddColumn("ProfessorPodeApagarSumario", DbType.Boolean)
                    t.AddColumn("ProfessorPodeMudarModuloSumario", DbType.Boolean)
                    t.AddColumn("SMTPEnableSSL", DbType.Boolean)
                    t.AddColumn("Smtp", DbType.String)
                    t.AddColumn("SumariosFCTPorAluno", DbType.Boolean)
                    t.AddColumn("SumariosObrigatoriosFaltas", DbType.Boolean)
                    t.AddColumn("SumariosPAPPorAluno", DbType.Boolean)
                    t.AddColumn("SumariosPeloHorario", DbType.Boolean)
                    t.AddColumn("SumariosPorHoraInicioFim", DbType.Boolean)
                    t.AddColumn("TipoMXPortaria235", DbType.Int32)
                    ' TotalFaltasPorAnoLectivo, UsaProgramaGestRec and UsaProgramaGestRecP are the
                    ' three Boolean columns whose properties have no ...HasValue companion; the
                    ' other 28 Boolean columns have one.
                    t.AddColumn("TotalFaltasPorAnoLectivo", DbType.Boolean)
                    t.AddColumn("UsaCriteriosAvaliacao", DbType.Boolean)
                    t.AddColumn("UsaObjetivosDeAvaliacao", DbType.Boolean)
                    t.AddColumn("UsaProgramaGestRec", DbType.Boolean)
                    t.AddColumn("UsaProgramaGestRecP", DbType.Boolean)
                    t.AddColumn("UsaProgramaWinga", DbType.Boolean)
                    t.AddColumn("UsarGamaIPs", DbType.Boolean)
                    t.AddColumn("WebServiceSIGE3", DbType.String)
                    ' Stored only after every AddColumn call, so _schema never refers to a table
                    ' that is still missing columns.
                    _schema = t
                End If
                ' Returns the cached table. GetSchema and the static column properties both end up
                ' here, so whichever of them runs first triggers the build above.
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' The ActiveRecord base calls this to learn the table and its columns when it loads, saves
        ''' and reads values. Returning the shared Schema keeps every instance on the same column
        ''' list.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Key column value, read and written through the base class's per-record column values
        ''' like every other field. The Columns constant must match the name added in Schema, or the
        ''' accessor no longer refers to that column.
        ''' </summary>
        Public Property Pk_Configuracao As Integer
            Get
                ' Because the type is a plain Integer and there is no ...HasValue companion, this
                ' property alone cannot show whether a key has been set on the record.
                Return GetColumnValue(Of Integer)(Columns.Pk_Configuracao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Configuracao, value)
            End Set
        End Property

        ''' <summary>
        ''' Static lookups like this one read Schema, so calling one first builds the table if
        ''' nothing else has. They find the column by a literal name, which must stay equal to the
        ''' name passed to AddColumn.
        ''' </summary>
        Public Shared ReadOnly Property Pk_ConfiguracaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Configuracao")
            End Get
        End Property

        ''' <summary>
        ''' Boolean column pattern used by most properties. The getter asks the base class for the
        ''' value typed as Boolean, and the setter hands the new value to SetColumnValue, which
        ''' keeps it on the record until the next save writes it.
        ''' </summary>
        Public Property AnoCurricular123 As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.AnoCurricular123)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.AnoCurricular123, value)
            End Set
        End Property

        ''' <summary>
        ''' A Boolean return cannot carry absence, so this companion, through HasColumnValue, is how
        ''' a caller tells a column that holds False from one that holds no value yet.
        ''' </summary>
        Public ReadOnly Property AnoCurricular123HasValue As Boolean
            Get
                Return HasColumnValue(Columns.AnoCurricular123)
            End Get
        End Property

        ''' <summary>
        ''' Returns the schema's column object rather than this record's value, for code that needs
        ''' column metadata such as its name or DbType.
        ''' </summary>
        Public Shared ReadOnly Property AnoCurricular123Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AnoCurricular123")
            End Get
        End Property

        Public Property AutorizacaoNotasPeloDT As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.AutorizacaoNotasPeloDT)
            End Get
            Set(value As Boolean)
                ' Only changes the value held on this record; nothing reaches the database until
                ' the base class saves the record.
                SetColumnValue(Columns.AutorizacaoNotasPeloDT, value)
            End Set
        End Property

        Public ReadOnly Property AutorizacaoNotasPeloDTHasValue As Boolean
            Get
                ' HasColumnValue asks the base class whether this record has a value for the
                ' column at all, separately from the Boolean the getter above returns.
                Return HasColumnValue(Columns.AutorizacaoNotasPeloDT)
            End Get
        End Property

        Public Shared ReadOnly Property AutorizacaoNotasPeloDTColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("AutorizacaoNotasPeloDT")
            End Get
        End Property

        ''' <summary>
        ''' The accessors here enforce no rule between columns: setting one Boolean leaves every
        ''' other column's value as it was.
        ''' </summary>
        Public Property ConfigurarTipoSumario As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.ConfigurarTipoSumario)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.ConfigurarTipoSumario, value)
            End Set
        End Property

        Public ReadOnly Property ConfigurarTipoSumarioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.ConfigurarTipoSumario)
            End Get
        End Property

        Public Shared ReadOnly Property ConfigurarTipoSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ConfigurarTipoSumario")
            End Get
        End Property

        ''' <summary>
        ''' The property type Boolean mirrors the DbType.Boolean registered for this column in
        ''' Schema; changing one without the other leaves the getter asking for a type the column
        ''' was not declared with.
        ''' </summary>
        Public Property DCMexeAreaAdministrativa As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.DCMexeAreaAdministrativa)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.DCMexeAreaAdministrativa, value)
            End Set
        End Property

        Public ReadOnly Property DCMexeAreaAdministrativaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.DCMexeAreaAdministrativa)
            End Get
        End Property

        Public Shared ReadOnly Property DCMexeAreaAdministrativaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DCMexeAreaAdministrativa")
            End Get
        End Property

        ''' <summary>
        ''' Reads through the Columns constant rather than a literal, so renaming the constant
        ''' carries over to the getter, the setter and the HasValue property together.
        ''' </summary>
        Public Property DCMexeHabilitacoes As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.DCMexeHabilitacoes)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.DCMexeHabilitacoes, value)
            End Set
        End Property

        Public ReadOnly Property DCMexeHabilitacoesHasValue As Boolean
            Get
                Return HasColumnValue(Columns.DCMexeHabilitacoes)
            End Get
        End Property

        Public Shared ReadOnly Property DCMexeHabilitacoesColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DCMexeHabilitacoes")
            End Get
        End Property

        ''' <summary>
        ''' Like the other flags, the value set here is held on the record and saved with the rest
        ''' of the row, so several flags changed before one save are written together.
        ''' </summary>
        Public Property DCPodeMexerSumarios As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.DCPodeMexerSumarios)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.DCPodeMexerSumarios, value)
            End Set
        End Property

        Public ReadOnly Property DCPodeMexerSumariosHasValue As Boolean
            Get
                Return HasColumnValue(Columns.DCPodeMexerSumarios)
            End Get
        End Property

        Public Shared ReadOnly Property DCPodeMexerSumariosColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DCPodeMexerSumarios")
            End Get
        End Property

        ''' <summary>
        ''' The getter, setter and HasValue property all name the same Columns constant, and they
        ''' stay consistent only while each refers to that one constant.
        ''' </summary>
        Public Property DTPodeApagarFaltas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.DTPodeApagarFaltas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.DTPodeApagarFaltas, value)
            End Set
        End Property

        Public ReadOnly Property DTPodeApagarFaltasHasValue As Boolean
            Get
                Return HasColumnValue(Columns.DTPodeApagarFaltas)
            End Get
        End Property

        Public Shared ReadOnly Property DTPodeApagarFaltasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DTPodeApagarFaltas")
            End Get
        End Property

        ''' <summary>
        ''' Same Boolean pattern. It is linked to DTPodeApagarFaltas above only by its name, since
        ''' neither property's accessors read the other.
        ''' </summary>
        Public Property DTPodeMarcarFaltas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.DTPodeMarcarFaltas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.DTPodeMarcarFaltas, value)
            End Set
        End Property

        Public ReadOnly Property DTPodeMarcarFaltasHasValue As Boolean
            Get
                Return HasColumnValue(Columns.DTPodeMarcarFaltas)
            End Get
        End Property

        Public Shared ReadOnly Property DTPodeMarcarFaltasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DTPodeMarcarFaltas")
            End Get
        End Property

        ''' <summary>
        ''' Callers that must treat an unset flag differently from False check
        ''' FaltasRecupParaLimiteFaltasHasValue before relying on this getter.
        ''' </summary>
        Public Property FaltasRecupParaLimiteFaltas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.FaltasRecupParaLimiteFaltas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.FaltasRecupParaLimiteFaltas, value)
            End Set
        End Property

        Public ReadOnly Property FaltasRecupParaLimiteFaltasHasValue As Boolean
            Get
                Return HasColumnValue(Columns.FaltasRecupParaLimiteFaltas)
            End Get
        End Property

        Public Shared ReadOnly Property FaltasRecupParaLimiteFaltasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("FaltasRecupParaLimiteFaltas")
            End Get
        End Property

        ''' <summary>
        ''' The getter's Integer type cannot show that Fk_Escola was never set, and no ...HasValue
        ''' companion exists for this column.
        ''' </summary>
        Public Property Fk_Escola As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Escola)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Escola, value)
            End Set
        End Property

        ''' <summary>
        ''' Gives the schema's column object for Fk_Escola, found by the same literal name that
        ''' Schema registered.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Escola")
            End Get
        End Property

        ''' <summary>
        ''' Boolean flag with a HasValue companion, following the same getter and setter shape as
        ''' the flags above.
        ''' </summary>
        Public Property LimitarSumariosAosTemposModulos As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.LimitarSumariosAosTemposModulos)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.LimitarSumariosAosTemposModulos, value)
            End Set
        End Property

        Public ReadOnly Property LimitarSumariosAosTemposModulosHasValue As Boolean
            Get
                Return HasColumnValue(Columns.LimitarSumariosAosTemposModulos)
            End Get
        End Property

        Public Shared ReadOnly Property LimitarSumariosAosTemposModulosColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("LimitarSumariosAosTemposModulos")
            End Get
        End Property

        ''' <summary>
        ''' The text is returned as the base class holds it; the accessor does no trimming or
        ''' validation, and the setter passes the given string to SetColumnValue unchanged.
        ''' </summary>
        Public Property LoginSMTP As String
            Get
                Return GetColumnValue(Of String)(Columns.LoginSMTP)
            End Get
            Set(value As String)
                SetColumnValue(Columns.LoginSMTP, value)
            End Set
        End Property

        Public Shared ReadOnly Property LoginSMTPColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("LoginSMTP")
            End Get
        End Property

        ''' <summary>
        ''' Stored as DbType.Boolean per Schema. The getter reads only this record's values and
        ''' never queries the database itself.
        ''' </summary>
        Public Property MostraLicencaNosRelatorios As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.MostraLicencaNosRelatorios)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.MostraLicencaNosRelatorios, value)
            End Set
        End Property

        Public ReadOnly Property MostraLicencaNosRelatoriosHasValue As Boolean
            Get
                Return HasColumnValue(Columns.MostraLicencaNosRelatorios)
            End Get
        End Property

        Public Shared ReadOnly Property MostraLicencaNosRelatoriosColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MostraLicencaNosRelatorios")
            End Get
        End Property

        ''' <summary>
        ''' The value comes from what a constructor loaded or a setter stored on this record;
        ''' reading it has no side effects on other columns.
        ''' </summary>
        Public Property NotificacaoLimiteFaltas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.NotificacaoLimiteFaltas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.NotificacaoLimiteFaltas, value)
            End Set
        End Property

        Public ReadOnly Property NotificacaoLimiteFaltasHasValue As Boolean
            Get
                Return HasColumnValue(Columns.NotificacaoLimiteFaltas)
            End Get
        End Property

        Public Shared ReadOnly Property NotificacaoLimiteFaltasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NotificacaoLimiteFaltas")
            End Get
        End Property

        ''' <summary>
        ''' Integer limit stored as Int32. For example, setting 3 keeps 3 on the record, and a read
        ''' returns 3 until another set or load replaces it. The accessors do no range check, so 0
        ''' or negative values pass through unchanged.
        ''' </summary>
        Public Property NumeroMaximoDiasParaFazerSumario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroMaximoDiasParaFazerSumario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, value)
            End Set
        End Property

        ''' <summary>
        ''' An Integer getter always yields a number, so this is the check that separates a stored
        ''' value, even 0, from a column without one.
        ''' </summary>
        Public ReadOnly Property NumeroMaximoDiasParaFazerSumarioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.NumeroMaximoDiasParaFazerSumario)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroMaximoDiasParaFazerSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroMaximoDiasParaFazerSumario")
            End Get
        End Property

        ''' <summary>
        ''' A separate column from the day limit, and setting one does not change the other. For
        ''' example, 2 and 30 can be held at the same time as two independent values.
        ''' </summary>
        Public Property NumeroMaximoMinutosParaFazerSumario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroMaximoMinutosParaFazerSumario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario, value)
            End Set
        End Property

        Public ReadOnly Property NumeroMaximoMinutosParaFazerSumarioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroMaximoMinutosParaFazerSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroMaximoMinutosParaFazerSumario")
            End Get
        End Property

        ''' <summary>
        ''' Boolean flag with its own HasValue companion; nothing in these accessors ties it to the
        ''' ordering flags that follow.
        ''' </summary>
        Public Property NumeroNaPautaProcesso As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.NumeroNaPautaProcesso)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.NumeroNaPautaProcesso, value)
            End Set
        End Property

        Public ReadOnly Property NumeroNaPautaProcessoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.NumeroNaPautaProcesso)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroNaPautaProcessoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroNaPautaProcesso")
            End Get
        End Property

        ''' <summary>
        ''' OrdemNaturalModulos and OrdemPautasAlfabetica below are separate Boolean columns, and
        ''' the accessors do nothing to stop both from being True at once.
        ''' </summary>
        Public Property OrdemNaturalModulos As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.OrdemNaturalModulos)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.OrdemNaturalModulos, value)
            End Set
        End Property

        Public ReadOnly Property OrdemNaturalModulosHasValue As Boolean
            Get
                Return HasColumnValue(Columns.OrdemNaturalModulos)
            End Get
        End Property

        Public Shared ReadOnly Property OrdemNaturalModulosColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("OrdemNaturalModulos")
            End Get
        End Property

        ''' <summary>
        ''' Independent of OrdemNaturalModulos above; each has its own constant, getter, setter and
        ''' HasValue property.
        ''' </summary>
        Public Property OrdemPautasAlfabetica As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.OrdemPautasAlfabetica)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.OrdemPautasAlfabetica, value)
            End Set
        End Property

        Public ReadOnly Property OrdemPautasAlfabeticaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.OrdemPautasAlfabetica)
            End Get
        End Property

        Public Shared ReadOnly Property OrdemPautasAlfabeticaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("OrdemPautasAlfabetica")
            End Get
        End Property

        ''' <summary>
        ''' String column of the SMTP group with no HasValue companion; the setter hands the text to
        ''' SetColumnValue unchanged.
        ''' </summary>
        Public Property PasswSMTP As String
            Get
                Return GetColumnValue(Of String)(Columns.PasswSMTP)
            End Get
            Set(value As String)
                SetColumnValue(Columns.PasswSMTP, value)
            End Set
        End Property

        Public Shared ReadOnly Property PasswSMTPColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PasswSMTP")
            End Get
        End Property

        ''' <summary>
        ''' Integer? property over an Int32 column. The setter passes Nothing straight to
        ''' SetColumnValue, and the getter asks the base class for an Integer?. For example, setting
        ''' 2525 and reading it back before any reload yields 2525.
        ''' </summary>
        Public Property PortaSMTP As Integer?
            Get
                Return GetColumnValue(Of Integer?)(Columns.PortaSMTP)
            End Get
            Set(value As Integer?)
                SetColumnValue(Columns.PortaSMTP, value)
            End Set
        End Property

        Public Shared ReadOnly Property PortaSMTPColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PortaSMTP")
            End Get
        End Property

        ''' <summary>
        ''' ProfessorPodeApagarFaltas is a distinct column from DTPodeApagarFaltas, with its own
        ''' getter, setter and HasValue property, so the two can hold different values.
        ''' </summary>
        Public Property ProfessorPodeApagarFaltas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.ProfessorPodeApagarFaltas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.ProfessorPodeApagarFaltas, value)
            End Set
        End Property

        Public ReadOnly Property ProfessorPodeApagarFaltasHasValue As Boolean
            Get
                Return HasColumnValue(Columns.ProfessorPodeApagarFaltas)
            End Get
        End Property

        Public Shared ReadOnly Property ProfessorPodeApagarFaltasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ProfessorPodeApagarFaltas")
            End Get
        End Property

        ''' <summary>
        ''' Boolean flag of the same shape. A set here only marks this one column on the record for
        ''' the next save.
        ''' </summary>
        Public Property ProfessorPodeApagarSumario As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.ProfessorPodeApagarSumario)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.ProfessorPodeApagarSumario, value)
            End Set
        End Property

        Public ReadOnly Property ProfessorPodeApagarSumarioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.ProfessorPodeApagarSumario)
            End Get
        End Property

        Public Shared ReadOnly Property ProfessorPodeApagarSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ProfessorPodeApagarSumario")
            End Get
        End Property

        ''' <summary>
        ''' Third of the ProfessorPode... flags; the three are separate columns, and no accessor
        ''' reads another's value.
        ''' </summary>
        Public Property ProfessorPodeMudarModuloSumario As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.ProfessorPodeMudarModuloSumario)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.ProfessorPodeMudarModuloSumario, value)
            End Set
        End Property

        Public ReadOnly Property ProfessorPodeMudarModuloSumarioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.ProfessorPodeMudarModuloSumario)
            End Get
        End Property

        Public Shared ReadOnly Property ProfessorPodeMudarModuloSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ProfessorPodeMudarModuloSumario")
            End Get
        End Property

        ''' <summary>
        ''' SMTPEnableSSL is the only Boolean among the SMTP-named columns; the others are String or
        ''' Integer?. It is also the only one of them with a HasValue companion.
        ''' </summary>
        Public Property SMTPEnableSSL As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.SMTPEnableSSL)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.SMTPEnableSSL, value)
            End Set
        End Property

        Public ReadOnly Property SMTPEnableSSLHasValue As Boolean
            Get
                Return HasColumnValue(Columns.SMTPEnableSSL)
            End Get
        End Property

        Public Shared ReadOnly Property SMTPEnableSSLColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SMTPEnableSSL")
            End Get
        End Property

        ''' <summary>
        ''' String column with no HasValue companion. The name Smtp is used unchanged for the
        ''' property, the Columns constant and the schema column.
        ''' </summary>
        Public Property Smtp As String
            Get
                Return GetColumnValue(Of String)(Columns.Smtp)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Smtp, value)
            End Set
        End Property

        Public Shared ReadOnly Property SmtpColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Smtp")
            End Get
        End Property

        ''' <summary>
        ''' Five Boolean columns whose names start with Sumarios begin here, each with its own
        ''' HasValue companion; the accessors link none of them.
        ''' </summary>
        Public Property SumariosFCTPorAluno As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.SumariosFCTPorAluno)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.SumariosFCTPorAluno, value)
            End Set
        End Property

        Public ReadOnly Property SumariosFCTPorAlunoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.SumariosFCTPorAluno)
            End Get
        End Property

        Public Shared ReadOnly Property SumariosFCTPorAlunoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SumariosFCTPorAluno")
            End Get
        End Property

        ''' <summary>
        ''' Same Boolean pattern. Callers that must separate an unset value from False use
        ''' SumariosObrigatoriosFaltasHasValue.
        ''' </summary>
        Public Property SumariosObrigatoriosFaltas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.SumariosObrigatoriosFaltas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.SumariosObrigatoriosFaltas, value)
            End Set
        End Property

        Public ReadOnly Property SumariosObrigatoriosFaltasHasValue As Boolean
            Get
                Return HasColumnValue(Columns.SumariosObrigatoriosFaltas)
            End Get
        End Property

        Public Shared ReadOnly Property SumariosObrigatoriosFaltasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SumariosObrigatoriosFaltas")
            End Get
        End Property

        ''' <summary>
        ''' Separate from SumariosFCTPorAluno above, although the names share a pattern; each is
        ''' read and written through its own constant.
        ''' </summary>
        Public Property SumariosPAPPorAluno As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.SumariosPAPPorAluno)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.SumariosPAPPorAluno, value)
            End Set
        End Property

        Public ReadOnly Property SumariosPAPPorAlunoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.SumariosPAPPorAluno)
            End Get
        End Property

        Public Shared ReadOnly Property SumariosPAPPorAlunoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SumariosPAPPorAluno")
            End Get
        End Property

        ''' <summary>
        ''' Boolean flag with a HasValue companion; reading it returns this record's value only.
        ''' </summary>
        Public Property SumariosPeloHorario As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.SumariosPeloHorario)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.SumariosPeloHorario, value)
            End Set
        End Property

        Public ReadOnly Property SumariosPeloHorarioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.SumariosPeloHorario)
            End Get
        End Property

        Public Shared ReadOnly Property SumariosPeloHorarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SumariosPeloHorario")
            End Get
        End Property

        ''' <summary>
        ''' Last of the five Sumarios flags; like the others, its setter does not touch any other
        ''' column.
        ''' </summary>
        Public Property SumariosPorHoraInicioFim As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.SumariosPorHoraInicioFim)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.SumariosPorHoraInicioFim, value)
            End Set
        End Property

        Public ReadOnly Property SumariosPorHoraInicioFimHasValue As Boolean
            Get
                Return HasColumnValue(Columns.SumariosPorHoraInicioFim)
            End Get
        End Property

        Public Shared ReadOnly Property SumariosPorHoraInicioFimColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SumariosPorHoraInicioFim")
            End Get
        End Property

        ''' <summary>
        ''' Integer column. The accessors accept any Int32, so whichever values are meaningful for
        ''' it are not checked here.
        ''' </summary>
        Public Property TipoMXPortaria235 As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.TipoMXPortaria235)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.TipoMXPortaria235, value)
            End Set
        End Property

        ''' <summary>
        ''' Separates a stored number, including 0, from a column that has no value on this record.
        ''' </summary>
        Public ReadOnly Property TipoMXPortaria235HasValue As Boolean
            Get
                Return HasColumnValue(Columns.TipoMXPortaria235)
            End Get
        End Property

        Public Shared ReadOnly Property TipoMXPortaria235Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TipoMXPortaria235")
            End Get
        End Property

        ''' <summary>
        ''' One of the three Boolean properties without a HasValue companion, so this property's
        ''' Boolean is all it offers about the column.
        ''' </summary>
        Public Property TotalFaltasPorAnoLectivo As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.TotalFaltasPorAnoLectivo)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.TotalFaltasPorAnoLectivo, value)
            End Set
        End Property

        Public Shared ReadOnly Property TotalFaltasPorAnoLectivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TotalFaltasPorAnoLectivo")
            End Get
        End Property

        ''' <summary>
        ''' Boolean flag with a HasValue companion, in the same getter and setter shape as the other
        ''' flags.
        ''' </summary>
        Public Property UsaCriteriosAvaliacao As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaCriteriosAvaliacao)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaCriteriosAvaliacao, value)
            End Set
        End Property

        Public ReadOnly Property UsaCriteriosAvaliacaoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.UsaCriteriosAvaliacao)
            End Get
        End Property

        Public Shared ReadOnly Property UsaCriteriosAvaliacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaCriteriosAvaliacao")
            End Get
        End Property

        ''' <summary>
        ''' Independent of UsaCriteriosAvaliacao above; both are plain Boolean columns with their
        ''' own companions.
        ''' </summary>
        Public Property UsaObjetivosDeAvaliacao As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaObjetivosDeAvaliacao)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaObjetivosDeAvaliacao, value)
            End Set
        End Property

        Public ReadOnly Property UsaObjetivosDeAvaliacaoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.UsaObjetivosDeAvaliacao)
            End Get
        End Property

        Public Shared ReadOnly Property UsaObjetivosDeAvaliacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaObjetivosDeAvaliacao")
            End Get
        End Property

        ''' <summary>
        ''' UsaProgramaGestRec and UsaProgramaGestRecP below are two separate columns without
        ''' HasValue companions; setting one leaves the other unchanged.
        ''' </summary>
        Public Property UsaProgramaGestRec As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaProgramaGestRec)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaProgramaGestRec, value)
            End Set
        End Property

        Public Shared ReadOnly Property UsaProgramaGestRecColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaProgramaGestRec")
            End Get
        End Property

        ''' <summary>
        ''' Its own column, despite the near-identical name; it reads and writes only
        ''' Columns.UsaProgramaGestRecP.
        ''' </summary>
        Public Property UsaProgramaGestRecP As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaProgramaGestRecP)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaProgramaGestRecP, value)
            End Set
        End Property

        Public Shared ReadOnly Property UsaProgramaGestRecPColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaProgramaGestRecP")
            End Get
        End Property

        ''' <summary>
        ''' Unlike the two properties just above, UsaProgramaWinga has a HasValue companion.
        ''' </summary>
        Public Property UsaProgramaWinga As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaProgramaWinga)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaProgramaWinga, value)
            End Set
        End Property

        Public ReadOnly Property UsaProgramaWingaHasValue As Boolean
            Get
                Return HasColumnValue(Columns.UsaProgramaWinga)
            End Get
        End Property

        Public Shared ReadOnly Property UsaProgramaWingaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaProgramaWinga")
            End Get
        End Property

        ''' <summary>
        ''' Boolean flag with a HasValue companion; last of the Boolean columns in Schema order.
        ''' </summary>
        Public Property UsarGamaIPs As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsarGamaIPs)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsarGamaIPs, value)
            End Set
        End Property

        Public ReadOnly Property UsarGamaIPsHasValue As Boolean
            Get
                Return HasColumnValue(Columns.UsarGamaIPs)
            End Get
        End Property

        Public Shared ReadOnly Property UsarGamaIPsColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsarGamaIPs")
            End Get
        End Property

        ''' <summary>
        ''' Last String column; like the other three, its property has no HasValue companion.
        ''' </summary>
        Public Property WebServiceSIGE3 As String
            Get
                Return GetColumnValue(Of String)(Columns.WebServiceSIGE3)
            End Get
            Set(value As String)
                SetColumnValue(Columns.WebServiceSIGE3, value)
            End Set
        End Property

        ''' <summary>
        ''' The last static column lookup. These lookups use literal names rather than the Columns
        ''' constants, so a rename must change both the literal and the constant.
        ''' </summary>
        Public Shared ReadOnly Property WebServiceSIGE3Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("WebServiceSIGE3")
            End Get
        End Property

        ''' <summary>
        ''' Column names as constants, used by every getter, setter and HasValue property and
        ''' available to callers, for example for the two-argument constructor. Each one must equal
        ''' the name given to AddColumn in Schema.
        ''' </summary>
        Public NotInheritable Class Columns
            ''' <summary>
            ''' The key column's name, matching the only column added with the extra flags in
            ''' Schema.
            ''' </summary>
            Public Const Pk_Configuracao As String = "Pk_Configuracao"
            Public Const AnoCurricular123 As String = "AnoCurricular123"
            Public Const AutorizacaoNotasPeloDT As String = "AutorizacaoNotasPeloDT"
            Public Const ConfigurarTipoSumario As String = "ConfigurarTipoSumario"
            Public Const DCMexeAreaAdministrativa As String = "DCMexeAreaAdministrativa"
            Public Const DCMexeHabilitacoes As String = "DCMexeHabilitacoes"
            Public Const DCPodeMexerSumarios As String = "DCPodeMexerSumarios"
            Public Const DTPodeApagarFaltas As String = "DTPodeApagarFaltas"
            Public Const DTPodeMarcarFaltas As String = "DTPodeMarcarFaltas"
            Public Const FaltasRecupParaLimiteFaltas As String = "FaltasRecupParaLimiteFaltas"
            ''' <summary>
            ''' Name to pass with a value to the two-argument constructor when loading by this
            ''' column instead of by the key.
            ''' </summary>
            Public Const Fk_Escola As String = "Fk_Escola"
            Public Const LimitarSumariosAosTemposModulos As String = "LimitarSumariosAosTemposModulos"
            Public Const LoginSMTP As String = "LoginSMTP"
            Public Const MostraLicencaNosRelatorios As String = "MostraLicencaNosRelatorios"
            Public Const NotificacaoLimiteFaltas As String = "NotificacaoLimiteFaltas"
            Public Const NumeroMaximoDiasParaFazerSumario As String = "NumeroMaximoDiasParaFazerSumario"
            Public Const NumeroMaximoMinutosParaFazerSumario As String = "NumeroMaximoMinutosParaFazerSumario"
            Public Const NumeroNaPautaProcesso As String = "NumeroNaPautaProcesso"
            Public Const OrdemNaturalModulos As String = "OrdemNaturalModulos"
            Public Const OrdemPautasAlfabetica As String = "OrdemPautasAlfabetica"
            Public Const PasswSMTP As String = "PasswSMTP"
            ''' <summary>
            ''' Names the column that the Integer? property reads and writes.
            ''' </summary>
            Public Const PortaSMTP As String = "PortaSMTP"
            Public Const ProfessorPodeApagarFaltas As String = "ProfessorPodeApagarFaltas"
            Public Const ProfessorPodeApagarSumario As String = "ProfessorPodeApagarSumario"
            Public Const ProfessorPodeMudarModuloSumario As String = "ProfessorPodeMudarModuloSumario"
            Public Const SMTPEnableSSL As String = "SMTPEnableSSL"
            Public Const Smtp As String = "Smtp"
            Public Const SumariosFCTPorAluno As String = "SumariosFCTPorAluno"
            Public Const SumariosObrigatoriosFaltas As String = "SumariosObrigatoriosFaltas"
            Public Const SumariosPAPPorAluno As String = "SumariosPAPPorAluno"
            Public Const SumariosPeloHorario As String = "SumariosPeloHorario"
            Public Const SumariosPorHoraInicioFim As String = "SumariosPorHoraInicioFim"
            Public Const TipoMXPortaria235 As String = "TipoMXPortaria235"
            Public Const TotalFaltasPorAnoLectivo As String = "TotalFaltasPorAnoLectivo"
            Public Const UsaCriteriosAvaliacao As String = "UsaCriteriosAvaliacao"
            Public Const UsaObjetivosDeAvaliacao As String = "UsaObjetivosDeAvaliacao"
            Public Const UsaProgramaGestRec As String = "UsaProgramaGestRec"
            Public Const UsaProgramaGestRecP As String = "UsaProgramaGestRecP"
            Public Const UsaProgramaWinga As String = "UsaProgramaWinga"
            Public Const UsarGamaIPs As String = "UsarGamaIPs"
            ''' <summary>
            ''' The last constant. Adding a column means adding a constant here, an AddColumn call
            ''' in Schema and the matching properties, all under the same name.
            ''' </summary>
            Public Const WebServiceSIGE3 As String = "WebServiceSIGE3"
        End Class

    End Class

End Namespace
