Imports InovarProfissionalDAL

Public Class ApplicationHelperConfigs_profissional

    Public Property OrdenarPautaAlfabeticamente As Boolean
    Public Property NumPautaTurmaProcesso As Boolean = False
    Public Property AnoCurricular123 As Boolean = False

    Public ReadOnly Property LogUtilizadorIP() As String
        Get
            ' Keeps only the first 50 characters of the name; shorter names are returned whole.
            Return Mid(Utils.ConstroiNomeUtilizadorParaLOGS(), 1, 50)
        End Get
    End Property

    Public Property MostraLicencaNosRelatorios As Boolean
    Public Property LicenciadoNosRelatorios As String
    ''' <summary>
    ''' Starts with a fixed value, unlike LicenciadoNosRelatorios, which stays Nothing until it is
    ''' assigned.
    ''' </summary>
    Public Property NomeEmpresaNosRelatorios As String = "Galmelio +AZ"

    Public Property ConfigOrdemNAturalModulos As Boolean

    ''' <summary>
    ''' (JA CORRIGIDO NOS RELATORIOS)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ConfigSumariosPeloHorarios As Boolean

    Public Property ConfigSumariosLimitarTemposModulos As Boolean

    ''' <summary>
    ''' ate quantos dias anteriores permite inserir sumarios nas aulas das turmas
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ConfigLimiteMaximoDiasSumarios As Integer

    Public Property ProfessorPodeMudarModuloSumario As Boolean
    Public Property SumariosPorHoraInicioFim As Boolean

    ''' <summary>
    ''' Configuração por modalidade de existem tipos de sumario: NORMAL e EXTENSIVO 
    ''' (fica a false para todas as modalidade para que fique como ate aqui, ou seja, todos os sumarios com tempo de 50 minutos, exceto DT)
    ''' (fica a true, para as modalidades que o tempo do sumarios é parametrizavel na origem do modulo atribuido na Turma) 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ConfigUsaConfiguracaoTipoDeSumario As Boolean

    Public Property ConfigSumariosDCPodeMexer As Boolean

    ''' <summary>
    ''' Sumários - Tempo Máximo - Valor Máximo do Tempo de um Sumário (ENT)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ConfigLimiteMaximoMinutosSumarios As Integer
    ''' <summary>
    ''' Keyed by school year, with no initial value, so it is Nothing until assigned. Years missing
    ''' from it use the defaults in GetValorFormulaParaMinutosTempoLectivo.
    ''' </summary>
    Public Property ValorFormulaParaMinutosTempoLetivo As Dictionary(Of Integer, Double)

    Public Property ConfigDTPodeMarcarFaltas As Boolean
    Public Property ProfessorPodeApagarSumario As Boolean

    Public Property Sige3EnderecoWebService As String

    Public Property EscolaUsaGamaIPS As Boolean
    Public Property ConfigMarcacaoFaltasSumarioObrigatorio As Boolean

    Public Property ProfessorPodeApagarFaltas As Boolean

    Public Property EmailSMTP As String
    Public Property EmailLoginSMTP As String
    Public Property EmailPasswSMTP As String
    Public Property EmailEnableSSL As Boolean
    Public Property EmailPortaSMTP As String

    ''' <summary>
    ''' AS PRINCIPIO SIUP-SERVIDOR APENAS PODE CONSULTAR
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DCPodeMexerAreaAdministrativa As Boolean

    Public Property SumariosFCTPorAluno As Boolean
    Public Property SumariosPAPPorAluno As Boolean

    Public Property ConfigAutorizaNotasDT As Boolean

    Public Property ConfigUsaObjetivosDeAvaliacao As Boolean

    Public Property ConfigTipoMXPortaria235 As InovarProfissionalDAL.DAL.UtilService.TipoConfigMXPortaria235
    ''' <summary>
    ''' Indica se o calculo do total de faltas dos alunos deverá ser efetuado por Ano Lectivo. Possui uma secção de parametrização por escola, separador SUMÁRIOS
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ConfigTotalFaltasPorAnoLectivo As Boolean
    Public Property UsaCriteriosAvaliacao As Boolean

    Public Property DCPodeMexerHabilitacoes As Boolean

    Public Property EscolaTemProgramaGestRec As Boolean
    Public Property EscolaUsaPessoal As Boolean
    Public Property EscolaUsaProgramaWinGA As Boolean

    Public Property ConfigDTPodeApagarFaltas As Boolean

    Public Property ConfigNotificacoesLimiteFaltas As Boolean
    Public Property FaltasRecupParaLimiteFaltas As Boolean

    ''' <summary>
    ''' A value stored for the school year is returned as it is. Otherwise the default is a fraction
    ''' of an hour: years from 2012 give 50/60 ≈ 0.8333 and earlier years give 45/60 = 0.75.
    ''' ValorFormulaParaMinutosTempoLetivo must be set before calling, or ContainsKey throws.
    ''' </summary>
    Public Function GetValorFormulaParaMinutosTempoLectivo(ByVal anoLectivo As Integer) As Double
        Dim minutosTempoLectivo As Double
        If Me.ValorFormulaParaMinutosTempoLetivo.ContainsKey(anoLectivo) Then
            minutosTempoLectivo = Me.ValorFormulaParaMinutosTempoLetivo(anoLectivo)
        Else
            ' In VB "/" always divides as floating point, so 50 / 60 is not truncated to 0.
            minutosTempoLectivo = If(anoLectivo >= 2012, 50, 45) / 60
        End If

        Return minutosTempoLectivo
    End Function

End Class
