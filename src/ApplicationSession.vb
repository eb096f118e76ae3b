' Loads the per-school configuration for the professional-education module into the shared
' application helper, and bundles the application and session helpers with a session ID. Carrega
' fetches the saved configuration record for _app.Escola.ID through the service layer and copies
' it field by field onto _app.Config_profissional. Both that lookup and the lecture-time formula
' read _app.Escola and _app.Escola_Profissional, so those must be filled before Carrega runs.
' ApplicationSession takes the current application and session helpers once, when it is
' constructed.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web

Public Class CarregaVariaveisProfissional

    ''' <summary>
    ''' Most settings are copied only when the record's matching HasValue flag is True. An unset
    ''' field therefore keeps whatever Config_profissional already held, either its own default or a
    ''' value left by an earlier load. A few fields are assigned regardless of their flags; those
    ''' are marked below.
    ''' </summary>
    Public Shared Sub Carrega(ByVal _app As ApplicationHelper)
        ' u is used only to build ValorFormulaParaMinutosTempoLetivo, and that happens on both the
        ' new-school path and the saved-record path.
        Dim u As New InovarProfissionalDAL.DAL.UtilService()
        Dim c As InovarProfissionalDAL.DAL.Configuracao = InovarServices.GLOBAL_.Profissional.ProfisionalService.GetConfig(_app.Escola.ID)

        ' With no saved record for this school, every setting below gets a fixed default and the
        ' method returns early. That path still builds ValorFormulaParaMinutosTempoLetivo but
        ' never sets the SMTP fields, MostraLicencaNosRelatorios, SumariosPorHoraInicioFim or
        ' FaltasRecupParaLimiteFaltas.
        If c.IsNew Then
            _app.Config_profissional.NumPautaTurmaProcesso = True
            _app.Config_profissional.OrdenarPautaAlfabeticamente = True
            _app.Config_profissional.ConfigTotalFaltasPorAnoLectivo = True
            _app.Config_profissional.ConfigLimiteMaximoDiasSumarios = 0
            _app.Config_profissional.ConfigLimiteMaximoMinutosSumarios = 0
            _app.Config_profissional.ConfigOrdemNAturalModulos = False
            _app.Config_profissional.ProfessorPodeApagarSumario = False
            _app.Config_profissional.ProfessorPodeMudarModuloSumario = True
            _app.Config_profissional.EscolaUsaGamaIPS = False

            _app.Config_profissional.ProfessorPodeApagarFaltas = False
            _app.Config_profissional.ConfigSumariosPeloHorarios = False
            _app.Config_profissional.ConfigSumariosLimitarTemposModulos = True
            _app.Config_profissional.Sige3EnderecoWebService = ""
            _app.Config_profissional.ConfigSumariosDCPodeMexer = False
            _app.Config_profissional.ConfigUsaConfiguracaoTipoDeSumario = False
            _app.Config_profissional.ConfigDTPodeMarcarFaltas = False
            _app.Config_profissional.AnoCurricular123 = False
            _app.Config_profissional.UsaCriteriosAvaliacao = False
            _app.Config_profissional.DCPodeMexerHabilitacoes = False
            _app.Config_profissional.ConfigMarcacaoFaltasSumarioObrigatorio = False
            _app.Config_profissional.DCPodeMexerAreaAdministrativa = False
            _app.Config_profissional.EscolaTemProgramaGestRec = False
            _app.Config_profissional.EscolaUsaPessoal = False
            _app.Config_profissional.EscolaUsaProgramaWinGA = False
            _app.Config_profissional.ConfigDTPodeApagarFaltas = False
            _app.Config_profissional.SumariosFCTPorAluno = False
            _app.Config_profissional.SumariosPAPPorAluno = False
            _app.Config_profissional.ConfigAutorizaNotasDT = False
            _app.Config_profissional.ConfigUsaObjetivosDeAvaliacao = False
            ' New schools default to PortariaAntiga, which is the same member that stored code 1
            ' maps to further down.
            _app.Config_profissional.ConfigTipoMXPortaria235 = InovarProfissionalDAL.DAL.UtilService.TipoConfigMXPortaria235.PortariaAntiga
            _app.Config_profissional.ConfigNotificacoesLimiteFaltas = False
            ' Built from the school ID and its MISI code, so Escola_Profissional must already be
            ' loaded at this point.
            _app.Config_profissional.ValorFormulaParaMinutosTempoLetivo =
            u.ConstroiValorFormulaParaMinutosTempoLectivo(_app.Escola.ID, _app.Escola_Profissional.CodigoMISI)
            Exit Sub
        End If

        ' From here on, each setting follows the same pattern: copy it only when the stored field
        ' has a value, otherwise keep the current in-memory value.
        If c.ProfessorPodeApagarFaltasHasValue Then
            _app.Config_profissional.ProfessorPodeApagarFaltas = c.ProfessorPodeApagarFaltas
        End If

        If c.MostraLicencaNosRelatoriosHasValue Then
            _app.Config_profissional.MostraLicencaNosRelatorios = c.MostraLicencaNosRelatorios
        End If

        If c.OrdemNaturalModulosHasValue Then
            _app.Config_profissional.ConfigOrdemNAturalModulos = c.OrdemNaturalModulos
        End If

        If c.SumariosPeloHorarioHasValue Then
            _app.Config_profissional.ConfigSumariosPeloHorarios = c.SumariosPeloHorario
        End If

        If c.LimitarSumariosAosTemposModulosHasValue Then
            _app.Config_profissional.ConfigSumariosLimitarTemposModulos = c.LimitarSumariosAosTemposModulos
        End If

        If c.NumeroMaximoDiasParaFazerSumarioHasValue Then
            _app.Config_profissional.ConfigLimiteMaximoDiasSumarios = c.NumeroMaximoDiasParaFazerSumario
        End If

        If c.ProfessorPodeMudarModuloSumarioHasValue Then
            _app.Config_profissional.ProfessorPodeMudarModuloSumario = c.ProfessorPodeMudarModuloSumario
        End If

        If c.SumariosPorHoraInicioFimHasValue Then
            _app.Config_profissional.SumariosPorHoraInicioFim = c.SumariosPorHoraInicioFim
        End If

        If c.ConfigurarTipoSumarioHasValue Then
            _app.Config_profissional.ConfigUsaConfiguracaoTipoDeSumario = c.ConfigurarTipoSumario
        End If

        If c.DCPodeMexerSumariosHasValue Then
            _app.Config_profissional.ConfigSumariosDCPodeMexer = c.DCPodeMexerSumarios
        End If

        If c.DCMexeAreaAdministrativaHasValue Then
            _app.Config_profissional.DCPodeMexerAreaAdministrativa = c.DCMexeAreaAdministrativa
        End If

        If c.NumeroMaximoMinutosParaFazerSumarioHasValue Then
            _app.Config_profissional.ConfigLimiteMaximoMinutosSumarios = c.NumeroMaximoMinutosParaFazerSumario
        End If
        ' Rebuilt on every load no matter what the record contains, independent of the HasValue
        ' checks around it.
        _app.Config_profissional.ValorFormulaParaMinutosTempoLetivo =
        u.ConstroiValorFormulaParaMinutosTempoLectivo(_app.Escola.ID, _app.Escola_Profissional.CodigoMISI)

        If c.DTPodeMarcarFaltasHasValue Then
            _app.Config_profissional.ConfigDTPodeMarcarFaltas = c.DTPodeMarcarFaltas
        End If

        If c.ProfessorPodeApagarSumarioHasValue Then
            _app.Config_profissional.ProfessorPodeApagarSumario = c.ProfessorPodeApagarSumario
        End If

        ' The SIGE3 address is tested for Nothing rather than for emptiness. Nothing keeps the
        ' current address, while an empty string from the record is copied and replaces it.
        If c.WebServiceSIGE3 IsNot Nothing Then
            _app.Config_profissional.Sige3EnderecoWebService = c.WebServiceSIGE3
        End If

        If c.UsarGamaIPsHasValue Then
            _app.Config_profissional.EscolaUsaGamaIPS = c.UsarGamaIPs
        End If


        If c.AnoCurricular123HasValue Then
            _app.Config_profissional.AnoCurricular123 = c.AnoCurricular123
        End If

        If c.SumariosObrigatoriosFaltasHasValue Then
            _app.Config_profissional.ConfigMarcacaoFaltasSumarioObrigatorio =
                 c.SumariosObrigatoriosFaltas
        End If

        If c.NumeroNaPautaProcessoHasValue Then
            _app.Config_profissional.NumPautaTurmaProcesso = c.NumeroNaPautaProcesso
        End If

        If c.OrdemPautasAlfabeticaHasValue Then
            _app.Config_profissional.OrdenarPautaAlfabeticamente = c.OrdemPautasAlfabetica
        End If

        If c.SumariosFCTPorAlunoHasValue Then
            _app.Config_profissional.SumariosFCTPorAluno = c.SumariosFCTPorAluno
        End If


        If c.SumariosPAPPorAlunoHasValue Then
            _app.Config_profissional.SumariosPAPPorAluno = c.SumariosPAPPorAluno
        End If

        ' Copied without any HasValue test, so the value stored in the record always replaces the
        ' True that a new school would get.
        _app.Config_profissional.ConfigTotalFaltasPorAnoLectivo =
            c.TotalFaltasPorAnoLectivo

        If c.AutorizacaoNotasPeloDTHasValue Then
            _app.Config_profissional.ConfigAutorizaNotasDT = c.AutorizacaoNotasPeloDT
        End If

        If c.UsaObjetivosDeAvaliacaoHasValue Then
            _app.Config_profissional.ConfigUsaObjetivosDeAvaliacao = c.UsaObjetivosDeAvaliacao
        End If

        If c.UsaCriteriosAvaliacaoHasValue Then
            _app.Config_profissional.UsaCriteriosAvaliacao = c.UsaCriteriosAvaliacao
        End If

        If c.DCMexeHabilitacoesHasValue Then
            _app.Config_profissional.DCPodeMexerHabilitacoes = c.DCMexeHabilitacoes
        End If

        If c.SumariosObrigatoriosFaltasHasValue Then
            _app.Config_profissional.ConfigMarcacaoFaltasSumarioObrigatorio =
             c.SumariosObrigatoriosFaltas
        End If

        ' Each SMTP field is applied on its own. For example, a record that holds only a server
        ' name keeps the login, password and port that were already loaded. Only SSL uses a
        ' HasValue flag; the other four are tested for Nothing.
        If c.Smtp IsNot Nothing Then _app.Config_profissional.EmailSMTP = c.Smtp
        If c.LoginSMTP IsNot Nothing Then _app.Config_profissional.EmailLoginSMTP = c.LoginSMTP
        If c.PasswSMTP IsNot Nothing Then _app.Config_profissional.EmailPasswSMTP = c.PasswSMTP
        If c.PortaSMTP IsNot Nothing Then _app.Config_profissional.EmailPortaSMTP = c.PortaSMTP
        If c.SMTPEnableSSLHasValue Then _app.Config_profissional.EmailEnableSSL = c.SMTPEnableSSL

        ' Either of the two GestRec flags is enough to turn this on, e.g. False Or True gives
        ' True.
        _app.Config_profissional.EscolaTemProgramaGestRec = c.UsaProgramaGestRec Or c.UsaProgramaGestRecP
        ' Taken from the subsystem service rather than from the school record, and refreshed on
        ' every load.
        _app.Config_profissional.EscolaUsaPessoal = InovarServices.SubSistema.TemPessoal()
        ' A missing value counts as False, because AndAlso skips reading UsaProgramaWinga when
        ' HasValue is False.
        _app.Config_profissional.EscolaUsaProgramaWinGA = c.UsaProgramaWingaHasValue AndAlso c.UsaProgramaWinga


        If c.DTPodeApagarFaltasHasValue Then
            _app.Config_profissional.ConfigDTPodeApagarFaltas = c.DTPodeApagarFaltas
        End If

        ' Stored codes 1, 2 and 3 map to the three rule members. Any other code leaves
        ' ConfigTipoMXPortaria235 unchanged, because the Select Case has no Case Else.
        If c.TipoMXPortaria235HasValue Then
            Select Case c.TipoMXPortaria235
                Case 1
                    _app.Config_profissional.ConfigTipoMXPortaria235 = InovarProfissionalDAL.DAL.UtilService.TipoConfigMXPortaria235.PortariaAntiga
                Case 2
                    _app.Config_profissional.ConfigTipoMXPortaria235 = InovarProfissionalDAL.DAL.UtilService.TipoConfigMXPortaria235.PortariaNova
                Case 3
                    _app.Config_profissional.ConfigTipoMXPortaria235 = InovarProfissionalDAL.DAL.UtilService.TipoConfigMXPortaria235.PortariaFinda2018_2019
            End Select
        End If

        ' Assigned on every load: an unset field gives False, so notifications stay off unless the
        ' record explicitly turns them on.
        _app.Config_profissional.ConfigNotificacoesLimiteFaltas = c.NotificacaoLimiteFaltasHasValue AndAlso c.NotificacaoLimiteFaltas

        ' Same rule as the line above, e.g. when HasValue is False the result is False whatever
        ' FaltasRecupParaLimiteFaltas holds.
        _app.Config_profissional.FaltasRecupParaLimiteFaltas = c.FaltasRecupParaLimiteFaltasHasValue AndAlso c.FaltasRecupParaLimiteFaltas

    End Sub


End Class

''' <summary>
''' Groups the application helper, the session helper and a caller-supplied session ID in one
''' object.
''' </summary>
Public Class ApplicationSession
    Private _App As ApplicationHelper
    Public Property App() As ApplicationHelper
        Get
            Return Me._App
        End Get
        Set(ByVal value As ApplicationHelper)
            Me._App = value
        End Set
    End Property
    Private _Session As SessionHelper
    Public Property Session() As SessionHelper
        Get
            Return Me._Session
        End Get
        Set(ByVal value As SessionHelper)
            Me._Session = value
        End Set
    End Property
    Private _IDSession As String
    Public Property IDSession() As String
        Get
            Return Me._IDSession
        End Get
        Set(ByVal value As String)
            Me._IDSession = value
        End Set
    End Property

    ''' <summary>
    ''' Both helpers are fetched from their static sources at construction, so the object must be
    ''' created where the application and session context are available. idSession is stored exactly
    ''' as given.
    ''' </summary>
    Public Sub New(ByVal idSession As String)
        Me.App = ApplicationHelper.GetFromApplication()
        Me.Session = SessionHelper.GetFromSession()

        Me.IDSession = idSession
    End Sub

End Class
