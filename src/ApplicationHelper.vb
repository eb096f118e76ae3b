' Builds and caches one shared ApplicationHelper for the web application. A private loader fills a
' new instance with subsystem flags, school identity, general settings, report logos,
' professional-course data, the consult URL, highlights and policies, then stores it in
' HttpContext application state under a fixed key. GetFromApplication returns the stored instance
' when the shared Loaded flag is set and otherwise loads one under a lock, while Refresh forces a
' full reload. The Refresh* methods patch one part of the stored instance in place and store it
' again. DaConfiguracoesGerais and GetConfigsProfissionalAsCopy build detached objects for a given
' school id and leave the stored instance alone.
Imports System.Web
Imports InovarDal.Tabelas.Desempenho
Imports InovarMais.Core.ApiEndPoint
Imports InovarMais.Core.[Shared]
Imports InovarServices.EnsinoBasico.Configuracao.Escola
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.GLOBAL_
Imports InovarServices.SubSistema
Imports InovarAlunos.EmbeddedResources

''' <summary>
''' Contem as variaveis globais da Application. Estas devem ser recarragas periodicamente para ter em atencao se existiram alteracoes aos valores.
''' </summary>
''' <remarks></remarks>
Public Class ApplicationHelper

    ''' <summary>
    ''' Key under which the instance lives in HttpApplicationState. Every read and every store in
    ''' this class uses it, so all requests share the same object.
    ''' </summary>
    Private Const APPKEY As String = "Current_Application_Inovar_Alunos"

    ''' <summary>
    ''' Rebuilds the whole instance even when one is already loaded. Clearing Loaded first sends
    ''' concurrent GetFromApplication callers past their fast path and into the lock, where they
    ''' wait and then pick up the new instance on their re-check. If the loader throws, the old
    ''' instance stays stored but Loaded stays False, so the next read reloads.
    ''' </summary>
    Public Shared Sub Refresh()
        SyncLock (s_loadLock)
            Loaded = False
            With CarregaApplicationHelper()
                .SetToApplication()
            End With
            ' Set only after the new instance is stored, so readers never see the old one as loaded.
            Loaded = True
        End SyncLock

        ' Runs after the lock is released, so this call is not serialised with other loads.
        Init.Refresh()
    End Sub

    ''' <summary>
    ''' Needs a current HTTP context. Callers that change an existing instance call this again so
    ''' the application entry keeps pointing at the changed object.
    ''' </summary>
    Private Sub SetToApplication()
        HttpContext.Current.Application(APPKEY) = Me
    End Sub
    ''' <summary>
    ''' Uses double-checked locking. The unlocked check serves the common case cheaply, and the
    ''' check inside the lock stops a second thread from loading again after another thread has just
    ''' finished.
    ''' </summary>
    Public Shared Function GetFromApplication() As ApplicationHelper

        Dim curCtx As HttpContext = HttpContext.Current
        Dim helper As ApplicationHelper = CType(curCtx.Application(APPKEY), ApplicationHelper)

        If helper IsNot Nothing AndAlso Loaded Then
            Return helper
        End If

        SyncLock (s_loadLock)
            helper = CType(curCtx.Application(APPKEY), ApplicationHelper)
            If (helper IsNot Nothing AndAlso Loaded) Then
                Return helper
            End If

            ' Loading happens while the lock is held, so only one thread builds an instance at a
            ' time and the others block until it is stored.
            helper = CarregaApplicationHelper()

            helper.SetToApplication()
            Loaded = True
        End SyncLock
        Return helper

    End Function

    ''' <summary>
    ''' Shared by all instances, not stored per object. It is True only after a complete load has
    ''' been stored, which is what lets readers trust the cached entry.
    ''' </summary>
    Private Shared Property Loaded As Boolean
    ''' <summary>
    ''' Private, so new instances come only from the loaders in this class.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Order matters here. CarregaDadosEscola sets Escola.ID, and the later loaders (general
    ''' settings, logos and professional data) all read that id.
    ''' </summary>
    Private Shared Function CarregaApplicationHelper() As ApplicationHelper
        Dim helper As New ApplicationHelper
        With helper.Config
            .TemProgramaSaseTruncatura = InovarServices.SubSistema.TemSaseTruncatura()
            .TemProgramaSaseInovar = InovarServices.SubSistema.TemSase()
            .TemProfissional = InovarServices.SubSistema.TemProfissional(False)
            .TemEFA = InovarServices.SubSistema.TemEfa()
            .TemRecorrente = InovarServices.SubSistema.TemRecorrente()
        End With

        helper.CarregaDadosEscola()
        helper.CarregaConfiguracoesGerais()
        helper.CarregaLogotiposRelatorios()
        EstelisaComponentesExternos()
        helper.CarregaProfissional()
        ' Always forced to False on load, whatever any earlier step put in Config.
        helper.Config.UsaInovarProfessor = False
        helper.UrlConsulta = GetURLConsulta()

        helper.DestaquesHelper = New ApplicationDestaquesHelper()

        ' Only the Ativo flag of the sign-in options is kept.
        helper.UsaGoogleSignIn = GoogleSignInService.GetOptions().Ativo

        helper.Politicas = New InovarServices.GLOBAL_.Politicas.PoliticasController().LoadAndGetPoliticas()

        ' Loaded is set by the callers only after every loader above has finished and the instance
        ' is stored. If any of them throws, it stays False and the next GetFromApplication tries
        ' the whole load again.

        Return helper
    End Function

    ''' <summary>
    ''' Prefers the EstagiosProfissional endpoint and falls back to SaseProfissional3 when the first
    ''' is missing or has a blank URL. If neither has a usable URL the result is an empty string,
    ''' never Nothing. For example, an EstagiosProfissional entry with URL "  " and a
    ''' SaseProfissional3 entry with a real URL return the second URL.
    ''' </summary>
    Private Shared Function GetURLConsulta() As String
        ' novo endpoint para estágios
        Dim url As String
        Dim apiEndpoints As List(Of InovarMais.Core.ApiEndPoint.Item) = New InovarMais.Core.ApiEndPoint().Get()
        Dim endPoint As InovarMais.Core.ApiEndPoint.Item = apiEndpoints.Find(Function(x) x.App = AppItem.EstagiosProfissional)

        If endPoint Is Nothing OrElse String.IsNullOrWhiteSpace(endPoint.URL) Then
            endPoint = apiEndpoints.Find(Function(x) x.App = AppItem.SaseProfissional3)
        End If

        If endPoint IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(endPoint.URL) Then
            url = endPoint.URL
        Else
            url = String.Empty
        End If
        Return url
    End Function

    ''' <summary>
    ''' Copies the school record into Escola. The id is fixed at 1 before the lookup, so every
    ''' loader that runs later works with that school.
    ''' </summary>
    Private Sub CarregaDadosEscola()
        Escola.ID = 1
        'identificacao da escola
        Dim esc As InovarDal.DALIDENT.Escola
        Dim s_Escola As New EscolaService()
        esc = s_Escola.TryGetDadosEscola(Escola.ID)
        Escola.Nome = esc.NomeEscola
        Escola.NomeImpressao = esc.NomeImpressao
        Escola.CodigoMISI = esc.CodigoEscola
        Escola.NomeOrgaoGestao = esc.NomeOrgaoGestao
        Escola.Morada = esc.Morada
        Escola.NomeChefeServicos = esc.NomeServicosAdm
        Escola.LocalidadeImpressao = esc.LocalidadeImpressao
        Escola.NIF = esc.Nif
        ' TipoContracto is left at its default when the record has no contract type.
        If esc.Fk_TipoContratoMEHasValue Then
            Escola.TipoContracto = esc.Fk_TipoContratoME
        End If
        Dim escolaSvc As New EscolaService

        Escola.Privada = escolaSvc.VerificaEscolaPrivada(esc.CodigoEscola)
        ' For Portugal the text fields on the record are used directly. For any other country the
        ' descriptions come from the Sae and OrgaoGestao records named by their foreign keys.
        If (InovarServices.Culture.GetCountry() = InovarServices.Culture.Country.PT) Then
            Escola.TipoChefeServicosAdministrativos = esc.TipoServicoAdministrativo
            Escola.TipoOrgaoGestao = esc.TipoOrgaoGestao
        Else
            Dim sae As New InovarDal.DALIDENT.Sae(esc.Fk_ServicosAdm)
            Escola.TipoChefeServicosAdministrativos = sae.Descricao
            Dim orgaoGestao As New InovarDal.DALIDENT.OrgaoGestao(esc.Fk_OrgaoGestao)
            Escola.TipoOrgaoGestao = orgaoGestao.Descricao
        End If

        ' CodigoPostal is set only when the key is present and the postcode row exists. Otherwise
        ' it keeps its previous value.
        If esc.Fk_CodigoPostalHasValue Then
            Dim cPostal As New InovarDal.DALMISI.T_Codigos_Postai(esc.Fk_CodigoPostal)
            If (Not cPostal.IsNew) Then
                Dim codigo As String = ""
                Dim cP3 As String = ""
                Dim localidade As String = ""
                Dim codigopostal As String = ""
                ' These columns are compared with DBNull.Value, so a null column becomes an empty
                ' string instead of failing on assignment.
                If cPostal.Codigo IsNot DBNull.Value Then
                    codigo = cPostal.Codigo
                End If

                If cPostal.CP3 IsNot DBNull.Value Then

                    cP3 = cPostal.CP3
                End If

                If cPostal.Localidade IsNot DBNull.Value Then
                    localidade = cPostal.Localidade
                End If

                ' Gives code, then "-" and CP3 only when CP3 is not empty, then a space and the
                ' locality. For example "1234" and "567" with "Terra" give "1234-567 Terra", and
                ' an empty CP3 gives "1234 Terra". An empty locality leaves a trailing space.
                codigopostal = codigo
                If cP3 <> "" Then
                    codigopostal += "-" + cP3
                End If

                codigopostal += " " + localidade

                Escola.CodigoPostal = codigopostal
            End If
        End If

        Escola.Telefone = esc.Telefone
        Escola.Telemovel = esc.Telemovel
        Escola.Fax = esc.Fax
        Escola.Email = esc.Email

        ' Freguesia, Concelho and Distrito follow the same rule: each is set only when its key has
        ' a value and the referenced row exists (not IsNew).
        If esc.Fk_FreguesiaHasValue Then
            Dim fr As New InovarDal.DALMISI.Freguesias_Misi(esc.Fk_Freguesia)
            If (Not fr.IsNew) Then
                Escola.Freguesia = fr.Freguesia
            End If
        End If

        If esc.Fk_ConcelhoHasValue Then
            Dim conc As New InovarDal.DALMISI.Concelhos_Misi(esc.Fk_Concelho)
            If (Not conc.IsNew) Then
                Escola.Concelho = conc.Concelho
            End If
        End If

        If esc.Fk_DistritoHasValue Then
            Dim dis As New InovarDal.DALMISI.Distritos_Misi(esc.Fk_Distrito)
            If (Not dis.IsNew) Then
                Escola.Distrito = dis.Distrito
            End If
        End If

        ' Fk_Dre 6 sets Acores and 7 sets Madeira. Any other value leaves both False, which makes
        ' Continente True.
        Escola.Acores = esc.Fk_Dre = 6
        Escola.Madeira = esc.Fk_Dre = 7
        Escola.Continente = Not Escola.Acores And Not Escola.Madeira

        Escola.CodigoMunicipio = esc.CodigoMunicipio
        ' A school counts as municipal whenever it has a non-empty municipality code.
        Escola.Municipalizada = Not String.IsNullOrEmpty(esc.CodigoMunicipio)
        Escola.EscolaE360 = esc.EscolaE360

        Escola.TipoDocIdent = esc.TipoDocIdent
        Escola.NumeroDocIdent = esc.NumeroDocIdent
        Escola.ValidadeDocIdent = esc.ValidadeDocIdent

    End Sub
    ''' <summary>
    ''' Stores only the day of the month (1 to 31) from the local clock. It then stores the instance
    ''' again so the value is kept in application state.
    ''' </summary>
    Public Sub SetDayToTask()
        UltimoDiaTarefaCorreu = Now.Day
        SetToApplication()
    End Sub
    Private Sub CarregaConfiguracoesGerais()
        ' The settings row is looked up by Fk_Escola = Escola.ID, so this must run after
        ' CarregaDadosEscola. Two sources are read: the DAL configuration row and a DTO from the
        ' school configuration service.
        Dim confEscola As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, Escola.ID)

        Dim dtoConf As DTOConfiguracao = New InovarServices.EnsinoBasico.Configuracao.Escola().Listar(Escola.ID)

        UsaSingleSignOn = confEscola.EnableSingleSession
        Config.OrdenarPautaAlfabeticamente = confEscola.OrdenarPautasAlfabeticamente
        Config.NumeroMaximoDiasParaFazerSumario = confEscola.NumeroMaximoDiasParaFazerSumario
        Config.NumeroMaximoMinutosParaFazerSumario = confEscola.NumeroMaximoMinutosParaFazerSumario
        Config.NumPautaTurmaProcesso = confEscola.NumeroNaPautaProcesso
        Config.UsaProgramaWinGA = confEscola.UsaProgramaWinga
        Config.TemProgramaGestRec = confEscola.UsaProgramaGestRec
        Config.TemProgramaGestRecP = confEscola.UsaProgramaGestRecP
        Config.MarcacaoFaltasSumarioObrigatorio = confEscola.SumariosObrigatoriosFaltas
        Config.TotalAulasFaltasPorPeriodo = confEscola.TotalAulasFaltasPorPeriodo
        Config.EscolaUsaProgramaSige2 = confEscola.UsaSige2
        Config.EscolaUsaProgramaSige3 = confEscola.UsaSige3
        Config.MostrarCFNaPauta = confEscola.MostraCFNasPautas
        Config.SoDtsEAdmin = confEscola.RestringeAplicacaoDTeAdmin
        Config.TextoRodapeBoletimMatriculas = confEscola.TextoRodapeBoletimMatriculas
        Config.TextoTopoBoletim = confEscola.TextoTopoBoletim
        Config.EmailEnableSSL = confEscola.SMTPEnableSSL
        Config.EmailPortaSMTP = confEscola.PortaSMTP
        Config.MostraTurnoXTurnoZero = confEscola.MostraTurnoXTurnoZero
        Config.ConvocatoriaReunioesDT = confEscola.ConvocatoriaReunioesDT
        Config.PDAPorDisciplinaPriCiclo = confEscola.PDAsPriCicloPorDisciplina
        Config.NumeroMaximoDiasParaFazerSumarioNaoLetivo = confEscola.NumeroMaximoDiasParaFazerSumarioNaoLetivo
        Config.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = confEscola.NumeroMaximoMinutosParaFazerSumarioNaoLetivo
        Config.PermiteImpressaoExcel = confEscola.PermiteImpressoesExcel
        Config.CalcularRM = confEscola.CalcularCIFRM
        Config.ParticipantesConsultamAta = confEscola.ParticipantesConsultamAtas
        Config.UsaCriteriosV2 = confEscola.UsaCriteriosV2
        Config.TituloRodape = confEscola.TituloRodape

        ' Nullable columns and Nothing strings are copied only when present. Otherwise the Config
        ' property keeps whatever default ApplicationHelperConfigs gives it.
        If (confEscola.VeSeAlunoJaTemSumarioHasValue) Then
            Config.VeSeAlunoJaTemSumario = confEscola.VeSeAlunoJaTemSumario
        End If
        If (confEscola.UsaSumariosHasValue) Then
            Config.CalculaAulasPelosSumarios = confEscola.UsaSumarios
        End If

        If confEscola.Smtp IsNot Nothing Then
            Config.EmailSMTP = confEscola.Smtp
        End If
        If confEscola.LoginSMTP IsNot Nothing Then
            Config.EmailLoginSMTP = confEscola.LoginSMTP
        End If
        If confEscola.PasswSMTP IsNot Nothing Then
            Config.EmailPasswSMTP = confEscola.PasswSMTP
        End If
        If confEscola.EmailRemetente IsNot Nothing Then
            Config.EmailNomeAmigavel = confEscola.EmailRemetente
        End If

        If confEscola.EmailResponderPara IsNot Nothing Then
            Config.EmailResponderPara = confEscola.EmailResponderPara
        End If

        If confEscola.Sige3WebServiceURL IsNot Nothing Then
            Config.Sige3WebServiceURL = confEscola.Sige3WebServiceURL
        End If
        If (confEscola.RestringeDatasSumarioHasValue) Then
            Config.DatasSumariosRestritasAsDoHorario = confEscola.RestringeDatasSumario
        End If
        If (confEscola.UsaPropostasAvaliacaoHasValue) Then
            Config.UtilizamPropostas = confEscola.UsaPropostasAvaliacao
        End If
        If (confEscola.PermiteImpressoesWordHasValue) Then
            Config.PermiteImpressaoWord = confEscola.PermiteImpressoesWord
        End If

        If (confEscola.ApenasAdminNaAreaGestaoHasValue) Then
            Config.ApenasAdminNaAreaGestao = confEscola.ApenasAdminNaAreaGestao
        End If

        ' These three settings come from the service DTO, not from the DAL row.
        Config.UtilizadoresPodemEditarEmail = dtoConf.UtilizadoresPodemEditarEmail
        Config.DTPodeJustificarFaltasTodosPeriodos = dtoConf.DTPodeJustificarFaltasTodosPeriodos
        Config.CalculaContagemPelasHoras = dtoConf.CalculaContagemPelasHoras

        If (confEscola.DL54ConselhoTurmaRTPHasValue) Then
            Config.DL54ConselhoTurmaRTP = confEscola.DL54ConselhoTurmaRTP
        End If
    End Sub

    ''' <summary>
    ''' Builds a one-row DataTable of eight byte-array columns that report layouts read. A slot
    ''' holds Nothing when no logo goes there.
    ''' </summary>
    Private Sub CarregaLogotiposRelatorios()
        Dim Imgserv As New InovarServices.EnsinoBasico.ImagensService()

        Dim logos As InovarServices.DALDTOs.DTOLogotiposRelatoriosByte = Imgserv.DaLogotiposRelatoriosByte(Me.Escola.ID)

        Dim dtImagens As New DataTable

        dtImagens.Columns.Add("SecretariaRegional", GetType(Byte()))
        dtImagens.Columns.Add("EscolaDireita", GetType(Byte()))
        dtImagens.Columns.Add("EscolaEsquerda", GetType(Byte()))
        dtImagens.Columns.Add("EscolaCentro", GetType(Byte()))
        dtImagens.Columns.Add("Rodape", GetType(Byte()))
        dtImagens.Columns.Add("Esquerda", GetType(Byte()))
        dtImagens.Columns.Add("Centro", GetType(Byte()))
        dtImagens.Columns.Add("Direita", GetType(Byte()))
        dtImagens.AcceptChanges()

        Dim EscolaDireita As Byte()
        Dim EscolaEsquerda As Byte()
        Dim EscolaCentro As Byte()

        Dim Rodape As Byte()

        Dim Esquerda As Byte()
        Dim Centro As Byte()
        Dim Direita As Byte()

        Dim SecretariaRegional As Byte()

        EscolaDireita = Nothing
        EscolaEsquerda = Nothing
        EscolaCentro = Nothing
        Esquerda = Nothing
        Centro = Nothing
        Direita = Nothing
        Rodape = Nothing
        SecretariaRegional = Nothing

        ' The school logo goes to the centre by default. Position "E" moves it to the left and "D"
        ' to the right, and any other value keeps it centred. The Escola* columns always hold only
        ' the school logo.
        If (logos.LogotipoEscolaNaImpressao) Then
            EscolaCentro = logos.Logotipo_Escola
            Centro = logos.Logotipo_Escola

            If (logos.LogotipoEscola_Posicao = "E") Then
                EscolaEsquerda = logos.Logotipo_Escola
                Esquerda = logos.Logotipo_Escola
                EscolaCentro = Nothing
                Centro = Nothing

            ElseIf (logos.LogotipoEscola_Posicao = "D") Then
                EscolaDireita = logos.Logotipo_Escola
                Direita = logos.Logotipo_Escola
                EscolaCentro = Nothing
                Centro = Nothing

            End If
        End If

        ' The ministry logo is applied after the school logo, so in the shared Esquerda, Centro
        ' and Direita columns it replaces a school logo at the same position. For example, school
        ' "E" with ministry "E" gives Esquerda = ministry logo and EscolaEsquerda = school logo.
        ' SecretariaRegional always receives the ministry logo when it is printed.
        If (logos.LogotipoMinisterioNaImpressao) Then
            SecretariaRegional = logos.Logotipo_ME

            If (logos.Logotipo_ME_Posicao = "E") Then
                Esquerda = logos.Logotipo_ME

            ElseIf (logos.Logotipo_ME_Posicao = "C") Then
                Centro = logos.Logotipo_ME

            ElseIf (logos.Logotipo_ME_Posicao = "D") Then
                Direita = logos.Logotipo_ME

            End If
        End If

        If (logos.LogotipoFundoSocialEuropeuNaImpressao) Then
            Rodape = logos.Logotipo_FundoSocialEuropeu
        End If

        ' Values are positional and must follow the column order declared above.
        dtImagens.Rows.Add(SecretariaRegional, EscolaDireita, EscolaEsquerda, EscolaCentro, Rodape, Esquerda, Centro, Direita)

        dtImagens.AcceptChanges()

        Logo = dtImagens
        ' Escola.Logotipo is set whether or not the school logo is enabled for printing.
        Escola.Logotipo = logos.Logotipo_Escola
    End Sub

    ''' <summary>
    ''' Sets shared properties on Faturacao.Web.StylerInit from embedded icons. These are
    ''' process-wide, and every full load assigns them again.
    ''' </summary>
    Private Shared Sub EstelisaComponentesExternos()
        ' Facturacao
        Faturacao.Web.StylerInit.ImgEditCellDG = MyResources.GetIcon(MyResourcesIcons.editPencelIcon16)
        Faturacao.Web.StylerInit.ImgDeleteCellDG = MyResources.GetIcon(MyResourcesIcons.deleteCrossIcone16)
        Faturacao.Web.StylerInit.ImgCopyCellDG = MyResources.GetIcon(MyResourcesIcons.CopiarGris16)
        Faturacao.Web.StylerInit.ImgPrintCellDG = MyResources.GetIcon(MyResourcesIcons.ImagePrint)
        Faturacao.Web.StylerInit.ImgErrorCellDG = MyResources.GetIcon(MyResourcesIcons.error)
        Faturacao.Web.StylerInit.ImgOkVerdeCellDG = MyResources.GetIcon(MyResourcesIcons.Ok16)
        Faturacao.Web.StylerInit.ImgLupaProcurar = MyResources.GetIcon(MyResourcesIcons.LupaProcurar)

    End Sub

    ''' <summary>
    ''' Uses the same TemProfissional(False) check as Config.TemProfissional. When it is false, the
    ''' professional data is never loaded and keeps its defaults.
    ''' </summary>
    Private Sub CarregaProfissional()
        If (InovarServices.SubSistema.TemProfissional(False)) Then
            CarregaVariaveisProfissional.Carrega(Me)
            _EscolaProfissional.Implementa(Me.Escola.ID, Me)
        End If
    End Sub
    ''' <summary>
    ''' Returns a new instance that is never stored in application state. Only Escola.ID is set,
    ''' plus what CarregaVariaveisProfissional fills in. School data and general settings stay at
    ''' their defaults.
    ''' </summary>
    Public Shared Function GetConfigsProfissionalAsCopy(idEscola As Integer) As ApplicationHelper
        Dim helper As New ApplicationHelper
        helper.Escola.ID = idEscola
        CarregaVariaveisProfissional.Carrega(helper)
        Return helper
    End Function

    ''' <summary>
    ''' Builds a detached configs object for any school id without touching the cached instance.
    ''' Unlike CarregaConfiguracoesGerais, it does not set UsaCriteriosV2,
    ''' CalculaContagemPelasHoras, DL54ConselhoTurmaRTP or UsaSingleSignOn, so callers get the
    ''' ApplicationHelperConfigs defaults for those.
    ''' </summary>
    Public Shared Function DaConfiguracoesGerais(IDEscola As Integer) As ApplicationHelperConfigs

        Dim confEscola As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, IDEscola)

        Dim dtoConf As DTOConfiguracao = New InovarServices.EnsinoBasico.Configuracao.Escola().Listar(IDEscola)

        Dim appHelperConfigs As New ApplicationHelperConfigs
        appHelperConfigs.OrdenarPautaAlfabeticamente = confEscola.OrdenarPautasAlfabeticamente
        appHelperConfigs.NumeroMaximoDiasParaFazerSumario = confEscola.NumeroMaximoDiasParaFazerSumario
        appHelperConfigs.NumeroMaximoMinutosParaFazerSumario = confEscola.NumeroMaximoMinutosParaFazerSumario
        appHelperConfigs.NumPautaTurmaProcesso = confEscola.NumeroNaPautaProcesso
        appHelperConfigs.UsaProgramaWinGA = confEscola.UsaProgramaWinga
        appHelperConfigs.TemProgramaGestRec = confEscola.UsaProgramaGestRec
        appHelperConfigs.TemProgramaGestRecP = confEscola.UsaProgramaGestRecP
        appHelperConfigs.MarcacaoFaltasSumarioObrigatorio = confEscola.SumariosObrigatoriosFaltas
        appHelperConfigs.TotalAulasFaltasPorPeriodo = confEscola.TotalAulasFaltasPorPeriodo
        appHelperConfigs.EscolaUsaProgramaSige2 = confEscola.UsaSige2
        appHelperConfigs.EscolaUsaProgramaSige3 = confEscola.UsaSige3
        appHelperConfigs.MostrarCFNaPauta = confEscola.MostraCFNasPautas
        appHelperConfigs.SoDtsEAdmin = confEscola.RestringeAplicacaoDTeAdmin
        appHelperConfigs.TextoTopoBoletim = confEscola.TextoTopoBoletim
        appHelperConfigs.TextoRodapeBoletimMatriculas = confEscola.TextoRodapeBoletimMatriculas
        appHelperConfigs.EmailEnableSSL = confEscola.SMTPEnableSSL
        appHelperConfigs.EmailPortaSMTP = confEscola.PortaSMTP
        appHelperConfigs.MostraTurnoXTurnoZero = confEscola.MostraTurnoXTurnoZero
        appHelperConfigs.ConvocatoriaReunioesDT = confEscola.ConvocatoriaReunioesDT
        appHelperConfigs.PDAPorDisciplinaPriCiclo = confEscola.PDAsPriCicloPorDisciplina
        appHelperConfigs.NumeroMaximoDiasParaFazerSumarioNaoLetivo = confEscola.NumeroMaximoDiasParaFazerSumarioNaoLetivo
        appHelperConfigs.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = confEscola.NumeroMaximoMinutosParaFazerSumarioNaoLetivo
        appHelperConfigs.PermiteImpressaoExcel = confEscola.PermiteImpressoesExcel
        appHelperConfigs.CalcularRM = confEscola.CalcularCIFRM
        appHelperConfigs.ParticipantesConsultamAta = confEscola.ParticipantesConsultamAtas
        appHelperConfigs.TituloRodape = confEscola.TituloRodape

        If (confEscola.VeSeAlunoJaTemSumarioHasValue) Then
            appHelperConfigs.VeSeAlunoJaTemSumario = confEscola.VeSeAlunoJaTemSumario
        End If
        If (confEscola.UsaSumariosHasValue) Then
            appHelperConfigs.CalculaAulasPelosSumarios = confEscola.UsaSumarios
        End If
        If confEscola.Smtp IsNot Nothing Then
            appHelperConfigs.EmailSMTP = confEscola.Smtp
        End If
        If confEscola.EmailRemetente IsNot Nothing Then
            appHelperConfigs.EmailNomeAmigavel = confEscola.EmailRemetente
        End If

        If confEscola.EmailResponderPara IsNot Nothing Then
            appHelperConfigs.EmailResponderPara = confEscola.EmailResponderPara
        End If

        If confEscola.LoginSMTP IsNot Nothing Then
            appHelperConfigs.EmailLoginSMTP = confEscola.LoginSMTP
        End If
        If confEscola.PasswSMTP IsNot Nothing Then
            appHelperConfigs.EmailPasswSMTP = confEscola.PasswSMTP
        End If
        If confEscola.Sige3WebServiceURL IsNot Nothing Then
            appHelperConfigs.Sige3WebServiceURL = confEscola.Sige3WebServiceURL
        End If
        If (confEscola.RestringeDatasSumarioHasValue) Then
            appHelperConfigs.DatasSumariosRestritasAsDoHorario = confEscola.RestringeDatasSumario
        End If
        If (confEscola.UsaPropostasAvaliacaoHasValue) Then
            appHelperConfigs.UtilizamPropostas = confEscola.UsaPropostasAvaliacao
        End If
        If (confEscola.PermiteImpressoesWordHasValue) Then
            appHelperConfigs.PermiteImpressaoWord = confEscola.PermiteImpressoesWord
        End If
        If (confEscola.ApenasAdminNaAreaGestaoHasValue) Then
            appHelperConfigs.ApenasAdminNaAreaGestao = confEscola.ApenasAdminNaAreaGestao
        End If

        appHelperConfigs.UtilizadoresPodemEditarEmail = dtoConf.UtilizadoresPodemEditarEmail
        appHelperConfigs.DTPodeJustificarFaltasTodosPeriodos = dtoConf.DTPodeJustificarFaltasTodosPeriodos

        Return appHelperConfigs

    End Function


    ''' <summary>
    ''' GetFromApplication may trigger a full load first. Reset then changes the shared instance in
    ''' place, so every reader sees it at once, and the instance is stored again.
    ''' </summary>
    Public Shared Sub RefreshDestaques()
        Dim helper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        helper.DestaquesHelper.Reset()
        helper.SetToApplication()
    End Sub

    ''' <summary>
    ''' Reloads only the policies on the shared instance and leaves the other loaded data as it is.
    ''' </summary>
    Public Shared Sub RefreshPoliticas()
        Dim helper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        helper.Politicas = New InovarServices.GLOBAL_.Politicas.PoliticasController().LoadAndGetPoliticas()
        helper.SetToApplication()
    End Sub

    ''' <summary>
    ''' The endpoint lookup runs before the cached instance is fetched. The instance is stored again
    ''' only when the URL actually changed.
    ''' </summary>
    Public Shared Sub RefreshURLConsulta()
        Dim novoUrl As String = GetURLConsulta()
        Dim helper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        If novoUrl <> helper.UrlConsulta Then
            helper.UrlConsulta = novoUrl
            helper.SetToApplication()
        End If
    End Sub

    ''' <summary>
    ''' Only Refresh and GetFromApplication take this lock around loading and storing.
    ''' </summary>
    Private Shared s_loadLock As New Object
    Private _Escola As New ApplicationHelperEscola
    Private _Config As New ApplicationHelperConfigs

    Private _MenusConfiguraveis As New System.Collections.Generic.List(Of InovarServices.AcessoMenusAlunos.ConfiguracaoDeAcesso)
    Private _TemProfissional As Boolean
    Private _TemEFA As Boolean
    Private _TemRecorrente As Boolean
    Private _EscolaProfissional As New ApplicationHelperEscolaProfissional
    Private _ConfigProfissional As New ApplicationHelperConfigs_profissional
    Private _Logo As DataTable
    Private _UltimoDiaTarefaCorreu As Integer

    Private _UsaSingleSignOn As Boolean
    Private _GravaPrePrint As Boolean
    Private _UrlConsulta As String
    Private _DestaquesHelper As ApplicationDestaquesHelper
    Private _UsaGoogleSignIn As Boolean
    Private _Politicas As InovarServices.GLOBAL_.Politicas.PoliticasController.Politicas

    ''' <summary>
    ''' Holds the single-row logo table from CarregaLogotiposRelatorios.
    ''' </summary>
    Public Property Logo As DataTable
        Get
            Return _Logo
        End Get
        Set(value As DataTable)
            _Logo = value
        End Set
    End Property

    Public Property UltimoDiaTarefaCorreu As Integer
        Get
            Return _UltimoDiaTarefaCorreu
        End Get
        Set(value As Integer)
            _UltimoDiaTarefaCorreu = value
        End Set
    End Property

    Public Property UsaSingleSignOn As Boolean
        Get
            Return _UsaSingleSignOn
        End Get
        Set(value As Boolean)
            _UsaSingleSignOn = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only reference, but the object's members are filled in place by the loaders above.
    ''' </summary>
    Public ReadOnly Property Escola As ApplicationHelperEscola
        Get
            Return _Escola
        End Get
    End Property
    Public ReadOnly Property Escola_Profissional As ApplicationHelperEscolaProfissional
        Get
            Return _EscolaProfissional
        End Get
    End Property
    Public ReadOnly Property Config As ApplicationHelperConfigs
        Get
            Return _Config
        End Get
    End Property

    Public ReadOnly Property Config_profissional As ApplicationHelperConfigs_profissional
        Get
            Return _ConfigProfissional
        End Get
    End Property

    Public Property GravaPrePrint As Boolean
        Get
            Return _GravaPrePrint
        End Get
        Set(value As Boolean)
            _GravaPrePrint = value
        End Set
    End Property
    Public Property UrlConsulta As String
        Get
            Return _UrlConsulta
        End Get
        Set(value As String)
            _UrlConsulta = value
        End Set
    End Property

    Public Property DestaquesHelper As ApplicationDestaquesHelper
        Get
            Return _DestaquesHelper
        End Get
        Set(value As ApplicationDestaquesHelper)
            _DestaquesHelper = value
        End Set
    End Property

    Public Property UsaGoogleSignIn As Boolean
        Get
            Return _UsaGoogleSignIn
        End Get
        Set(value As Boolean)
            _UsaGoogleSignIn = value
        End Set
    End Property

    Public Property Politicas As InovarServices.GLOBAL_.Politicas.PoliticasController.Politicas
        Get
            Return _Politicas
        End Get
        Set(value As InovarServices.GLOBAL_.Politicas.PoliticasController.Politicas)
            _Politicas = value
        End Set
    End Property
End Class
