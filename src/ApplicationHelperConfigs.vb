''' <summary>
''' Holds a flat set of application settings as auto-implemented properties with no behavior of
''' their own: Boolean flags start as False, Integer limits as 0, and most String values as an empty
''' string until a caller assigns them. Because no member validates its value or depends on another,
''' any rule linking them, such as the paired day and minute limits for lective and non-lective
''' cases, has to be kept by the code that fills or reads this object.
''' </summary>
Public Class ApplicationHelperConfigs

    Public Property UsaInovarProfessor As Boolean
    Public Property OrdenarPautaAlfabeticamente As Boolean
    Public Property VeSeAlunoJaTemSumario As Boolean
    Public Property CalculaAulasPelosSumarios As Boolean
    ''' <summary>
    ''' Starts at 0, and nothing here rejects zero or negative values, so readers must decide what
    ''' such a limit means.
    ''' </summary>
    Public Property NumeroMaximoDiasParaFazerSumario As Integer
    Public Property NumeroMaximoMinutosParaFazerSumario As Integer
    Public Property DatasSumariosRestritasAsDoHorario As Boolean
    Public Property AplicacaoMostraSoDadosEscola As Boolean
    Public Property NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer
    Public Property NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer
    Public Property TotalAulasFaltasPorPeriodo As Boolean
    Public Property EscolaUsaProgramaSige2 As Boolean
    Public Property EscolaUsaProgramaSige3 As Boolean
    ''' <summary>
    ''' Initialized to an empty string, so reading it before assignment yields "" rather than
    ''' Nothing.
    ''' </summary>
    Public Property Sige3WebServiceURL As String = ""
    Public Property NumPautaTurmaProcesso As Boolean
    Public Property MarcacaoFaltasSumarioObrigatorio As Boolean
    Public Property UsaProgramaWinGA As Boolean
    Public Property TemProgramaGestRec As Boolean
    Public Property TemProgramaGestRecP As Boolean
    Public Property TemProgramaSaseTruncatura As Boolean
    Public Property TemProgramaSaseInovar As Boolean
    Public Property MostrarCFNaPauta As Boolean
    Public Property SoDtsEAdmin As Boolean
    Public Property UtilizamPropostas As Boolean
    Public Property TextoRodapeBoletimMatriculas As String = ""
    Public Property MostraTurnoXTurnoZero As Boolean
    Public Property ConvocatoriaReunioesDT As Boolean
    Public Property PDAPorDisciplinaPriCiclo As Boolean
    Public Property PermiteImpressaoWord As Boolean
    Public Property ApenasAdminNaAreaGestao As Boolean
    Public Property PermiteImpressaoExcel As Boolean
    Public Property CalcularRM As Boolean
    Public Property ParticipantesConsultamAta As Boolean
    Public Property UtilizadoresPodemEditarEmail As Boolean
    Public Property DTPodeJustificarFaltasTodosPeriodos As Boolean
    Public Property CalculaContagemPelasHoras As Boolean
    Public Property TemProfissional As Boolean
    Public Property TemEFA As Boolean
    Public Property TemRecorrente As Boolean
    ''' <summary>
    ''' Unlike the other String properties, this one has no initializer and stays Nothing until
    ''' assigned.
    ''' </summary>
    Public Property TituloRodape As String
    Public Property TextoTopoBoletim As String = ""
    Public Property BloqueiaNumTurma As Boolean
    Public Property UsaCriteriosV2 As Boolean
    Public Property DL54ConselhoTurmaRTP As Boolean
    Public Property EmailSMTP As String = ""
    Public Property EmailLoginSMTP As String = ""
    Public Property EmailPasswSMTP As String = ""
    Public Property EmailEnableSSL As Boolean
    ''' <summary>
    ''' Kept as a String rather than an Integer, so consumers must parse it themselves and handle an
    ''' empty or non-numeric value.
    ''' </summary>
    Public Property EmailPortaSMTP As String = ""
    Public Property EmailResponderPara As String = ""
    Public Property EmailNomeAmigavel As String = ""

End Class
