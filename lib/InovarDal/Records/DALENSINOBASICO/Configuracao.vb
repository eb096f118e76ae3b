' Record class of the table Configuracao (generated from the table's columns that the program uses).
Imports SubSonic

Namespace InovarDal.DALENSINOBASICO
    <Serializable>
    Public Partial Class Configuracao
        Inherits ActiveRecord(Of Configuracao)

        ''' <summary>
        ''' Shared cache of the 44-column table description. It stays Nothing until the Schema
        ''' getter builds it, and all instances then reuse it.
        ''' </summary>
        Private Shared _schema As TableSchema.Table

        ''' <summary>
        ''' A new settings record. MarkNew flags it so that a save through ActiveRecord inserts a
        ''' row.
        ''' </summary>
        Public Sub New()
            MarkNew()
        End Sub

        ''' <summary>
        ''' Loads the settings row whose Pk_Configuracao matches keyID.
        ''' </summary>
        Public Sub New(keyID As Object)
            LoadByKey(keyID)
        End Sub

        ''' <summary>
        ''' Loads by a named column, for example Columns.Fk_Escola with an Integer value. Using the
        ''' Columns constant keeps the name in step with the schema.
        ''' </summary>
        Public Sub New(columnName As String, columnValue As Object)
            LoadByParam(columnName, columnValue)
        End Sub

        ''' <summary>
        ''' Single source of the column list. The typed properties, the Column accessors and
        ''' GetSchema all depend on it.
        ''' </summary>
        Public Shared ReadOnly Property Schema As TableSchema.Table
            Get
                ' Lazy build. The first read of Schema, of any Column accessor or of GetSchema
                ' runs the 44 AddColumn calls and stores the result. A second read finds _schema
                ' set and returns the same object without rebuilding.
                If _schema Is Nothing Then
                    ' Table name plus "Regulares", the same second argument used by the other
                    ' record classes.
                    Dim t As New TableSchema.Table("Configuracao", "Regulares")
                    ' Only the key column gets the two extra True flags. All 43 other columns are
                    ' added with name and DbType alone.
                    t.AddColumn("Pk_Configuracao", DbType.Int32, True, True)
                    ' Boolean columns are declared as DbType.Boolean and read through
                    ' GetColumnValue(Of Boolean); the two must be changed together.
                    t.AddColumn("ApenasAdminNaAreaGestao", DbType.Boolean)
                    t.AddColumn("CalcularCIFRM", DbType.Boolean)
                    t.AddColumn("ConvocatoriaReunioesDT", DbType.Boolean)
                    t.AddColumn("DL54ConselhoTurmaRTP", DbType.Boolean)
                    ' The String columns map to String properties below. Whether a missing value
                    ' comes back as Nothing is decided by GetColumnValue, not here.
                    t.AddColumn("EmailRemetente", DbType.String)
                    t.AddColumn("EmailResponderPara", DbType.String)
                    t.AddColumn("EnableSingleSession", DbType.Boolean)
                    ' Int32 column exposed as the Integer property Fk_Escola. It can be used with
                    ' New(columnName, columnValue) to load a settings row by that value.
                    t.AddColumn("Fk_Escola", DbType.Int32)
                    t.AddColumn("LoginSMTP", DbType.String)
                    t.AddColumn("MostraCFNasPautas", DbType.Boolean)
                    t.AddColumn("MostraTurnoXTurnoZero", DbType.Boolean)
                    ' The four NumeroMaximo columns are Int32. Their properties are Integer, so
                    ' values outside the Integer range cannot be set through them.
                    t.AddColumn("NumeroMaximoDiasParaFazerSumario", DbType.Int32)
                    t.AddColumn("NumeroMaximoDiasParaFazerSumarioNaoLetivo", DbType.Int32)
                    t.AddColumn("NumeroMaximoMinutosParaFazerSumario", DbType.Int32)
                    t.AddColumn("NumeroMaximoMinutosParaFazerSumarioNaoLetivo", DbType.Int32)
                    t.AddColumn("NumeroNaPautaProcesso", DbType.Boolean)
                    t.AddColumn("OrdenarPautasAlfabeticamente", DbType.Boolean)
                    t.AddColumn("PDAsPriCicloPorDisciplina", DbType.Boolean)
                    t.AddColumn("ParticipantesConsultamAtas", DbType.Boolean)
                    t.AddColumn("PasswSMTP", DbType.String)
                    t.AddColumn("PermiteImpressoesExcel", DbType.Boolean)
                    t.AddColumn("PermiteImpressoesWord", DbType.Boolean)
                    ' PortaSMTP is the only Int32 column in this block, sitting among String and
                    ' Boolean ones.
                    t.AddColumn("PortaSMTP", DbType.Int32)
                    t.AddColumn("RestringeAplicacaoDTeAdmin", DbType.Boolean)
                    t.AddColumn("RestringeDatasSumario", DbType.Boolean)
                    t.AddColumn("SMTPEnableSSL", DbType.Boolean)
                    ' The column order here does not affect the property lookups, which go by
                    ' name. PDAsPriCicloPorDisciplina, for example, precedes
                    ' ParticipantesConsultamAtas.
                    t.AddColumn("Sige3WebServiceURL", DbType.String)
                    t.AddColumn("Smtp", DbType.String)
                    t.AddColumn("SumariosObrigatoriosFaltas", DbType.Boolean)
                    t.AddColumn("TextoRodapeBoletimMatriculas", DbType.String)
                    t.AddColumn("TextoTopoBoletim", DbType.String)
                    t.AddColumn("TituloRodape", DbType.String)
                    t.AddColumn("TotalAulasFaltasPorPeriodo", DbType.Boolean)
                    t.AddColumn("UsaCriteriosV2", DbType.Boolean)
                    t.AddColumn("UsaProgramaGestRec", DbType.Boolean)
                    t.AddColumn("UsaProgramaGestRecP", DbType.Boolean)
                    t.AddColumn("UsaProgramaWinga", DbType.Boolean)
                    t.AddColumn("UsaPropostasAvaliacao", DbType.Boolean)
                    t.AddColumn("UsaSige2", DbType.Boolean)
                    t.AddColumn("UsaSige3", DbType.Boolean)
                    t.AddColumn("UsaSumarios", DbType.Boolean)
                    t.AddColumn("VeSeAlunoJaTemSumario", DbType.Boolean)
                    t.AddColumn("VerificaRF", DbType.Boolean)
                    ' Stored only after every column has been added, so a completed read never
                    ' sees a half-built table.
                    _schema = t
                End If
                Return _schema
            End Get
        End Property

        ''' <summary>
        ''' Gives the ActiveRecord base the same cached table that Schema returns.
        ''' </summary>
        Public Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Key value. Its column is the one matched when the record is loaded through New(keyID).
        ''' </summary>
        Public Property Pk_Configuracao As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Configuracao)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Configuracao, value)
            End Set
        End Property

        ''' <summary>
        ''' Static accessor that repeats the column name as a literal. It must stay equal to
        ''' Columns.Pk_Configuracao and to the AddColumn call.
        ''' </summary>
        Public Shared ReadOnly Property Pk_ConfiguracaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Pk_Configuracao")
            End Get
        End Property

        ''' <summary>
        ''' Boolean read via GetColumnValue(Of Boolean) under the name held in
        ''' Columns.ApenasAdminNaAreaGestao.
        ''' </summary>
        Public Property ApenasAdminNaAreaGestao As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.ApenasAdminNaAreaGestao)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.ApenasAdminNaAreaGestao, value)
            End Set
        End Property

        ''' <summary>
        ''' Asks the base class whether the column holds a value. Callers can check this before
        ''' trusting the Boolean the property above returns.
        ''' </summary>
        Public ReadOnly Property ApenasAdminNaAreaGestaoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.ApenasAdminNaAreaGestao)
            End Get
        End Property

        Public Shared ReadOnly Property ApenasAdminNaAreaGestaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ApenasAdminNaAreaGestao")
            End Get
        End Property

        ''' <summary>
        ''' Boolean column with no HasValue companion. Only seven Boolean columns have one:
        ''' ApenasAdminNaAreaGestao, DL54ConselhoTurmaRTP, PermiteImpressoesWord,
        ''' RestringeDatasSumario, UsaPropostasAvaliacao, UsaSumarios and VeSeAlunoJaTemSumario.
        ''' </summary>
        Public Property CalcularCIFRM As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.CalcularCIFRM)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.CalcularCIFRM, value)
            End Set
        End Property

        Public Shared ReadOnly Property CalcularCIFRMColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("CalcularCIFRM")
            End Get
        End Property

        Public Property ConvocatoriaReunioesDT As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.ConvocatoriaReunioesDT)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.ConvocatoriaReunioesDT, value)
            End Set
        End Property

        Public Shared ReadOnly Property ConvocatoriaReunioesDTColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ConvocatoriaReunioesDT")
            End Get
        End Property

        ''' <summary>
        ''' Setting this property only changes the in-memory column through SetColumnValue; the row
        ''' changes when the record is saved.
        ''' </summary>
        Public Property DL54ConselhoTurmaRTP As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.DL54ConselhoTurmaRTP)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.DL54ConselhoTurmaRTP, value)
            End Set
        End Property

        ''' <summary>
        ''' Reports through HasColumnValue whether DL54ConselhoTurmaRTP has a value, separately from
        ''' the Boolean the getter yields.
        ''' </summary>
        Public ReadOnly Property DL54ConselhoTurmaRTPHasValue As Boolean
            Get
                Return HasColumnValue(Columns.DL54ConselhoTurmaRTP)
            End Get
        End Property

        Public Shared ReadOnly Property DL54ConselhoTurmaRTPColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("DL54ConselhoTurmaRTP")
            End Get
        End Property

        ''' <summary>
        ''' String property backed by the EmailRemetente column. Reads and writes go by the Columns
        ''' constant.
        ''' </summary>
        Public Property EmailRemetente As String
            Get
                Return GetColumnValue(Of String)(Columns.EmailRemetente)
            End Get
            Set(value As String)
                SetColumnValue(Columns.EmailRemetente, value)
            End Set
        End Property

        Public Shared ReadOnly Property EmailRemetenteColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EmailRemetente")
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as EmailRemetente, using its own column name.
        ''' </summary>
        Public Property EmailResponderPara As String
            Get
                Return GetColumnValue(Of String)(Columns.EmailResponderPara)
            End Get
            Set(value As String)
                SetColumnValue(Columns.EmailResponderPara, value)
            End Set
        End Property

        Public Shared ReadOnly Property EmailResponderParaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EmailResponderPara")
            End Get
        End Property

        Public Property EnableSingleSession As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EnableSingleSession)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EnableSingleSession, value)
            End Set
        End Property

        Public Shared ReadOnly Property EnableSingleSessionColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("EnableSingleSession")
            End Get
        End Property

        ''' <summary>
        ''' Integer view of the Int32 Fk_Escola column declared in Schema.
        ''' </summary>
        Public Property Fk_Escola As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Escola)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Escola, value)
            End Set
        End Property

        Public Shared ReadOnly Property Fk_EscolaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Fk_Escola")
            End Get
        End Property

        ''' <summary>
        ''' LoginSMTP is one of the String columns; its value passes through SetColumnValue
        ''' unchanged.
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

        Public Property MostraCFNasPautas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.MostraCFNasPautas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.MostraCFNasPautas, value)
            End Set
        End Property

        Public Shared ReadOnly Property MostraCFNasPautasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MostraCFNasPautas")
            End Get
        End Property

        Public Property MostraTurnoXTurnoZero As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.MostraTurnoXTurnoZero)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.MostraTurnoXTurnoZero, value)
            End Set
        End Property

        Public Shared ReadOnly Property MostraTurnoXTurnoZeroColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("MostraTurnoXTurnoZero")
            End Get
        End Property

        ''' <summary>
        ''' Integer read via GetColumnValue(Of Integer), matching the Int32 declaration of this
        ''' column.
        ''' </summary>
        Public Property NumeroMaximoDiasParaFazerSumario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroMaximoDiasParaFazerSumario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroMaximoDiasParaFazerSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroMaximoDiasParaFazerSumario")
            End Get
        End Property

        ''' <summary>
        ''' The NaoLetivo counterpart of the property above. It has its own Int32 column and its own
        ''' Columns constant, so the two values are stored independently.
        ''' </summary>
        Public Property NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroMaximoDiasParaFazerSumarioNaoLetivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumarioNaoLetivo, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroMaximoDiasParaFazerSumarioNaoLetivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroMaximoDiasParaFazerSumarioNaoLetivo")
            End Get
        End Property

        ''' <summary>
        ''' Another Int32 column. Its name differs from NumeroMaximoDiasParaFazerSumario only in the
        ''' middle word, so check the constant when copying code.
        ''' </summary>
        Public Property NumeroMaximoMinutosParaFazerSumario As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroMaximoMinutosParaFazerSumario)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumario, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroMaximoMinutosParaFazerSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroMaximoMinutosParaFazerSumario")
            End Get
        End Property

        ''' <summary>
        ''' The NaoLetivo pair of NumeroMaximoMinutosParaFazerSumario, likewise stored in a separate
        ''' column.
        ''' </summary>
        Public Property NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NumeroMaximoMinutosParaFazerSumarioNaoLetivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NumeroMaximoMinutosParaFazerSumarioNaoLetivo, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroMaximoMinutosParaFazerSumarioNaoLetivoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroMaximoMinutosParaFazerSumarioNaoLetivo")
            End Get
        End Property

        ''' <summary>
        ''' Boolean column read and written under Columns.NumeroNaPautaProcesso.
        ''' </summary>
        Public Property NumeroNaPautaProcesso As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.NumeroNaPautaProcesso)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.NumeroNaPautaProcesso, value)
            End Set
        End Property

        Public Shared ReadOnly Property NumeroNaPautaProcessoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("NumeroNaPautaProcesso")
            End Get
        End Property

        Public Property OrdenarPautasAlfabeticamente As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.OrdenarPautasAlfabeticamente)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.OrdenarPautasAlfabeticamente, value)
            End Set
        End Property

        Public Shared ReadOnly Property OrdenarPautasAlfabeticamenteColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("OrdenarPautasAlfabeticamente")
            End Get
        End Property

        Public Property PDAsPriCicloPorDisciplina As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.PDAsPriCicloPorDisciplina)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.PDAsPriCicloPorDisciplina, value)
            End Set
        End Property

        Public Shared ReadOnly Property PDAsPriCicloPorDisciplinaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PDAsPriCicloPorDisciplina")
            End Get
        End Property

        Public Property ParticipantesConsultamAtas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.ParticipantesConsultamAtas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.ParticipantesConsultamAtas, value)
            End Set
        End Property

        Public Shared ReadOnly Property ParticipantesConsultamAtasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("ParticipantesConsultamAtas")
            End Get
        End Property

        ''' <summary>
        ''' String column PasswSMTP, read and written through GetColumnValue and SetColumnValue
        ''' under its Columns constant.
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
        ''' Boolean with no HasValue companion, unlike PermiteImpressoesWord further down.
        ''' </summary>
        Public Property PermiteImpressoesExcel As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.PermiteImpressoesExcel)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.PermiteImpressoesExcel, value)
            End Set
        End Property

        Public Shared ReadOnly Property PermiteImpressoesExcelColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PermiteImpressoesExcel")
            End Get
        End Property

        Public Property PermiteImpressoesWord As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.PermiteImpressoesWord)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.PermiteImpressoesWord, value)
            End Set
        End Property

        ''' <summary>
        ''' The companion of PermiteImpressoesWord, reporting whether that column holds a value.
        ''' </summary>
        Public ReadOnly Property PermiteImpressoesWordHasValue As Boolean
            Get
                Return HasColumnValue(Columns.PermiteImpressoesWord)
            End Get
        End Property

        Public Shared ReadOnly Property PermiteImpressoesWordColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PermiteImpressoesWord")
            End Get
        End Property

        ''' <summary>
        ''' Integer property over the Int32 PortaSMTP column.
        ''' </summary>
        Public Property PortaSMTP As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.PortaSMTP)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.PortaSMTP, value)
            End Set
        End Property

        Public Shared ReadOnly Property PortaSMTPColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("PortaSMTP")
            End Get
        End Property

        Public Property RestringeAplicacaoDTeAdmin As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.RestringeAplicacaoDTeAdmin)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.RestringeAplicacaoDTeAdmin, value)
            End Set
        End Property

        Public Shared ReadOnly Property RestringeAplicacaoDTeAdminColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("RestringeAplicacaoDTeAdmin")
            End Get
        End Property

        Public Property RestringeDatasSumario As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.RestringeDatasSumario)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.RestringeDatasSumario, value)
            End Set
        End Property

        ''' <summary>
        ''' HasValue companion of RestringeDatasSumario, answered by HasColumnValue.
        ''' </summary>
        Public ReadOnly Property RestringeDatasSumarioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.RestringeDatasSumario)
            End Get
        End Property

        Public Shared ReadOnly Property RestringeDatasSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("RestringeDatasSumario")
            End Get
        End Property

        Public Property SMTPEnableSSL As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.SMTPEnableSSL)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.SMTPEnableSSL, value)
            End Set
        End Property

        Public Shared ReadOnly Property SMTPEnableSSLColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SMTPEnableSSL")
            End Get
        End Property

        ''' <summary>
        ''' String column Sige3WebServiceURL, exposed as String through GetColumnValue(Of String).
        ''' </summary>
        Public Property Sige3WebServiceURL As String
            Get
                Return GetColumnValue(Of String)(Columns.Sige3WebServiceURL)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Sige3WebServiceURL, value)
            End Set
        End Property

        Public Shared ReadOnly Property Sige3WebServiceURLColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("Sige3WebServiceURL")
            End Get
        End Property

        ''' <summary>
        ''' The property name Smtp is spelled exactly like its column and its constant, so all three
        ''' must be renamed together.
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

        Public Property SumariosObrigatoriosFaltas As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.SumariosObrigatoriosFaltas)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.SumariosObrigatoriosFaltas, value)
            End Set
        End Property

        Public Shared ReadOnly Property SumariosObrigatoriosFaltasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("SumariosObrigatoriosFaltas")
            End Get
        End Property

        ''' <summary>
        ''' One of the three String columns near the end of the schema, with TextoTopoBoletim and
        ''' TituloRodape.
        ''' </summary>
        Public Property TextoRodapeBoletimMatriculas As String
            Get
                Return GetColumnValue(Of String)(Columns.TextoRodapeBoletimMatriculas)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TextoRodapeBoletimMatriculas, value)
            End Set
        End Property

        Public Shared ReadOnly Property TextoRodapeBoletimMatriculasColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TextoRodapeBoletimMatriculas")
            End Get
        End Property

        Public Property TextoTopoBoletim As String
            Get
                Return GetColumnValue(Of String)(Columns.TextoTopoBoletim)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TextoTopoBoletim, value)
            End Set
        End Property

        Public Shared ReadOnly Property TextoTopoBoletimColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TextoTopoBoletim")
            End Get
        End Property

        Public Property TituloRodape As String
            Get
                Return GetColumnValue(Of String)(Columns.TituloRodape)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TituloRodape, value)
            End Set
        End Property

        Public Shared ReadOnly Property TituloRodapeColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TituloRodape")
            End Get
        End Property

        ''' <summary>
        ''' Boolean column read through the Columns constant TotalAulasFaltasPorPeriodo.
        ''' </summary>
        Public Property TotalAulasFaltasPorPeriodo As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.TotalAulasFaltasPorPeriodo)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.TotalAulasFaltasPorPeriodo, value)
            End Set
        End Property

        Public Shared ReadOnly Property TotalAulasFaltasPorPeriodoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("TotalAulasFaltasPorPeriodo")
            End Get
        End Property

        ''' <summary>
        ''' Boolean column UsaCriteriosV2, declared as DbType.Boolean in Schema.
        ''' </summary>
        Public Property UsaCriteriosV2 As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaCriteriosV2)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaCriteriosV2, value)
            End Set
        End Property

        Public Shared ReadOnly Property UsaCriteriosV2Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaCriteriosV2")
            End Get
        End Property

        ''' <summary>
        ''' UsaProgramaGestRec and UsaProgramaGestRecP are separate Boolean columns whose names
        ''' differ by one letter.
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

        Public Property UsaProgramaWinga As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaProgramaWinga)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaProgramaWinga, value)
            End Set
        End Property

        Public Shared ReadOnly Property UsaProgramaWingaColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaProgramaWinga")
            End Get
        End Property

        Public Property UsaPropostasAvaliacao As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaPropostasAvaliacao)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaPropostasAvaliacao, value)
            End Set
        End Property

        ''' <summary>
        ''' Tells whether UsaPropostasAvaliacao holds a value, before the getter's Boolean is used.
        ''' </summary>
        Public ReadOnly Property UsaPropostasAvaliacaoHasValue As Boolean
            Get
                Return HasColumnValue(Columns.UsaPropostasAvaliacao)
            End Get
        End Property

        Public Shared ReadOnly Property UsaPropostasAvaliacaoColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaPropostasAvaliacao")
            End Get
        End Property

        ''' <summary>
        ''' UsaSige2 and UsaSige3 are two independent Boolean columns; nothing here ties one to the
        ''' other.
        ''' </summary>
        Public Property UsaSige2 As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaSige2)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaSige2, value)
            End Set
        End Property

        Public Shared ReadOnly Property UsaSige2Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaSige2")
            End Get
        End Property

        Public Property UsaSige3 As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaSige3)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaSige3, value)
            End Set
        End Property

        Public Shared ReadOnly Property UsaSige3Column As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaSige3")
            End Get
        End Property

        Public Property UsaSumarios As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.UsaSumarios)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.UsaSumarios, value)
            End Set
        End Property

        ''' <summary>
        ''' Companion that lets callers see whether UsaSumarios holds a value.
        ''' </summary>
        Public ReadOnly Property UsaSumariosHasValue As Boolean
            Get
                Return HasColumnValue(Columns.UsaSumarios)
            End Get
        End Property

        Public Shared ReadOnly Property UsaSumariosColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("UsaSumarios")
            End Get
        End Property

        Public Property VeSeAlunoJaTemSumario As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.VeSeAlunoJaTemSumario)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.VeSeAlunoJaTemSumario, value)
            End Set
        End Property

        ''' <summary>
        ''' HasValue check for VeSeAlunoJaTemSumario, made through HasColumnValue.
        ''' </summary>
        Public ReadOnly Property VeSeAlunoJaTemSumarioHasValue As Boolean
            Get
                Return HasColumnValue(Columns.VeSeAlunoJaTemSumario)
            End Get
        End Property

        Public Shared ReadOnly Property VeSeAlunoJaTemSumarioColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("VeSeAlunoJaTemSumario")
            End Get
        End Property

        ''' <summary>
        ''' Last column in the schema, read as Boolean under Columns.VerificaRF.
        ''' </summary>
        Public Property VerificaRF As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.VerificaRF)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.VerificaRF, value)
            End Set
        End Property

        ''' <summary>
        ''' Literal name lookup on the cached schema; the first call builds the table if no other
        ''' member has done so yet.
        ''' </summary>
        Public Shared ReadOnly Property VerificaRFColumn As TableSchema.TableColumn
            Get
                Return Schema.GetColumn("VerificaRF")
            End Get
        End Property

        ''' <summary>
        ''' The 44 constants, one for each AddColumn call. The typed properties depend on these
        ''' exact strings to find their values.
        ''' </summary>
        Public NotInheritable Class Columns
            ''' <summary>
            ''' Key column name. It is used both by the Pk_Configuracao property and when loading by
            ''' key.
            ''' </summary>
            Public Const Pk_Configuracao As String = "Pk_Configuracao"
            Public Const ApenasAdminNaAreaGestao As String = "ApenasAdminNaAreaGestao"
            Public Const CalcularCIFRM As String = "CalcularCIFRM"
            Public Const ConvocatoriaReunioesDT As String = "ConvocatoriaReunioesDT"
            Public Const DL54ConselhoTurmaRTP As String = "DL54ConselhoTurmaRTP"
            Public Const EmailRemetente As String = "EmailRemetente"
            Public Const EmailResponderPara As String = "EmailResponderPara"
            Public Const EnableSingleSession As String = "EnableSingleSession"
            Public Const Fk_Escola As String = "Fk_Escola"
            Public Const LoginSMTP As String = "LoginSMTP"
            Public Const MostraCFNasPautas As String = "MostraCFNasPautas"
            Public Const MostraTurnoXTurnoZero As String = "MostraTurnoXTurnoZero"
            Public Const NumeroMaximoDiasParaFazerSumario As String = "NumeroMaximoDiasParaFazerSumario"
            Public Const NumeroMaximoDiasParaFazerSumarioNaoLetivo As String = "NumeroMaximoDiasParaFazerSumarioNaoLetivo"
            Public Const NumeroMaximoMinutosParaFazerSumario As String = "NumeroMaximoMinutosParaFazerSumario"
            Public Const NumeroMaximoMinutosParaFazerSumarioNaoLetivo As String = "NumeroMaximoMinutosParaFazerSumarioNaoLetivo"
            Public Const NumeroNaPautaProcesso As String = "NumeroNaPautaProcesso"
            Public Const OrdenarPautasAlfabeticamente As String = "OrdenarPautasAlfabeticamente"
            Public Const PDAsPriCicloPorDisciplina As String = "PDAsPriCicloPorDisciplina"
            Public Const ParticipantesConsultamAtas As String = "ParticipantesConsultamAtas"
            Public Const PasswSMTP As String = "PasswSMTP"
            Public Const PermiteImpressoesExcel As String = "PermiteImpressoesExcel"
            Public Const PermiteImpressoesWord As String = "PermiteImpressoesWord"
            Public Const PortaSMTP As String = "PortaSMTP"
            Public Const RestringeAplicacaoDTeAdmin As String = "RestringeAplicacaoDTeAdmin"
            Public Const RestringeDatasSumario As String = "RestringeDatasSumario"
            Public Const SMTPEnableSSL As String = "SMTPEnableSSL"
            Public Const Sige3WebServiceURL As String = "Sige3WebServiceURL"
            Public Const Smtp As String = "Smtp"
            Public Const SumariosObrigatoriosFaltas As String = "SumariosObrigatoriosFaltas"
            Public Const TextoRodapeBoletimMatriculas As String = "TextoRodapeBoletimMatriculas"
            Public Const TextoTopoBoletim As String = "TextoTopoBoletim"
            Public Const TituloRodape As String = "TituloRodape"
            Public Const TotalAulasFaltasPorPeriodo As String = "TotalAulasFaltasPorPeriodo"
            Public Const UsaCriteriosV2 As String = "UsaCriteriosV2"
            Public Const UsaProgramaGestRec As String = "UsaProgramaGestRec"
            Public Const UsaProgramaGestRecP As String = "UsaProgramaGestRecP"
            Public Const UsaProgramaWinga As String = "UsaProgramaWinga"
            Public Const UsaPropostasAvaliacao As String = "UsaPropostasAvaliacao"
            Public Const UsaSige2 As String = "UsaSige2"
            Public Const UsaSige3 As String = "UsaSige3"
            Public Const UsaSumarios As String = "UsaSumarios"
            Public Const VeSeAlunoJaTemSumario As String = "VeSeAlunoJaTemSumario"
            ''' <summary>
            ''' Final constant. When a column is added, its constant, its AddColumn call, its
            ''' property and its Column accessor all have to be added together.
            ''' </summary>
            Public Const VerificaRF As String = "VerificaRF"
        End Class

    End Class

End Namespace
