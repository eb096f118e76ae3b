' Assembles a report-button bar into a container panel, holds fixed configuration constants, and
' exposes per-school feature switches. Every public BarraImpressoesHelper entry point creates a
' top-docked BarraImpressoesBasico, empties the target panel and adds the bar. All but one of them
' fill the bar through the shared Build routine first. SingularCases mostly forwards each question
' to a ConfigInovarAlunosManager built on demand, either from the school NIF held in application
' state or from a NIF the caller supplies. Several switches also read the signed-in user or the
' selected school year from session state, so their answers depend on that state being present.
Imports System.Web
Imports i9.Reporting

''' <summary>
''' Stateless helper whose members are all Shared; the panel passed in is the only existing object
''' it changes. Its previous children are disposed, so callers must not keep using references to
''' them.
''' </summary>
Public Class BarraImpressoesHelper
    ''' <summary>
    ''' Professional-course variant. It is the same as the plain overload (menu 0, no name filter)
    ''' except that it passes CursosProfissionais as the teaching modality, and it is the only entry
    ''' point here that sets a modality other than NaoDefinido.
    ''' </summary>
    Public Shared Sub BuildBarraImpressoesProfissional(ByVal panel As Gizmox.WebGUI.Forms.Panel, ByVal reports As IEnumerable(Of IAmReportButton))
        Build(panel, reports, 0, Nothing, InovarServices.ModalidadeDeEnsino.CursosProfissionais)
    End Sub

    ''' <summary>
    ''' Default bar: menu 0 and a Nothing filter, which Build hands straight to PopulateForm; what 0
    ''' and Nothing select is decided there.
    ''' </summary>
    Public Shared Sub BuildBarraImpressoes(ByVal panel As Gizmox.WebGUI.Forms.Panel, ByVal reports As IEnumerable(Of IAmReportButton))
        Build(panel, reports, 0, Nothing, InovarServices.ModalidadeDeEnsino.NaoDefinido)
    End Sub

    ''' <summary>
    ''' The area value is handed to Build's Integer menu parameter, so it arrives as its integer
    ''' form. The empty argument slot keeps toshow at its default of Nothing.
    ''' </summary>
    Public Shared Sub BuildBarraImpressoes(ByVal panel As Gizmox.WebGUI.Forms.Panel, ByVal reports As IEnumerable(Of IAmReportButton), ByVal menu As App.AppStruct.AreaAdministrativa)
        Build(panel, reports, menu,, InovarServices.ModalidadeDeEnsino.NaoDefinido)
    End Sub

    ''' <summary>
    ''' Same path as the administrative overload, with a teaching-area menu value converted to
    ''' Integer for Build.
    ''' </summary>
    Public Shared Sub BuildBarraImpressoes(ByVal panel As Gizmox.WebGUI.Forms.Panel, ByVal reports As IEnumerable(Of IAmReportButton), ByVal menu As App.AppStruct.AreaDocente)
        Build(panel, reports, menu,, InovarServices.ModalidadeDeEnsino.NaoDefinido)
    End Sub

    ''' <summary>
    ''' Same path again for the management-area menu; none of the three area overloads can pass a
    ''' toshow list.
    ''' </summary>
    Public Shared Sub BuildBarraImpressoes(ByVal panel As Gizmox.WebGUI.Forms.Panel, ByVal reports As IEnumerable(Of IAmReportButton), ByVal menu As App.AppStruct.AreaGestao)
        Build(panel, reports, menu, , InovarServices.ModalidadeDeEnsino.NaoDefinido)
    End Sub

    ''' <summary>
    ''' Only public overload that forwards a caller's toshow list. Leaving toshow out behaves like
    ''' the area overloads given the same integer menu.
    ''' </summary>
    Public Shared Sub BuildBarraImpressoes(ByVal panel As Gizmox.WebGUI.Forms.Panel, ByVal reports As IEnumerable(Of IAmReportButton), ByVal menu As Integer, Optional ByVal toshow As List(Of String) = Nothing)
        Build(panel, reports, menu, toshow, InovarServices.ModalidadeDeEnsino.NaoDefinido)
    End Sub

    ''' <summary>
    ''' Configures and fills the new bar before touching the panel, so if PopulateForm throws, the
    ''' panel keeps its old contents and nothing is added. The empty string is passed as
    ''' PopulateForm's last argument on every call.
    ''' </summary>
    Private Shared Sub Build(ByVal panel As Gizmox.WebGUI.Forms.Panel, ByVal reports As IEnumerable(Of IAmReportButton), ByVal menu As Integer, Optional ByVal toshow As List(Of String) = Nothing, Optional ByVal modalidade As InovarServices.ModalidadeDeEnsino = InovarServices.ModalidadeDeEnsino.NaoDefinido)
        Dim barraImpressoes As New BarraImpressoesBasico With {.Dock = Gizmox.WebGUI.Forms.DockStyle.Top}
        barraImpressoes.PopulateForm(reports, menu, toshow, modalidade, "")
        ' Disposing the old children before adding means repeated calls replace the bar rather
        ' than stacking several bars in the panel, and any control previously shown there is no
        ' longer usable.
        panel.DisposeChildren()
        panel.Controls.Add(barraImpressoes)
    End Sub

    ''' <summary>
    ''' Places a bar without calling PopulateForm, so the panel gets the bar control but no report
    ''' buttons are supplied to it from here.
    ''' </summary>
    Public Shared Sub BuildBarraImpressoes(ByVal panel As Gizmox.WebGUI.Forms.Panel)
        Dim barraImpressoes As New BarraImpressoesBasico With {.Dock = Gizmox.WebGUI.Forms.DockStyle.Top}
        panel.DisposeChildren()
        panel.Controls.Add(barraImpressoes)
    End Sub
End Class

Namespace Vars
    ''' <summary>
    ''' Compile-time constants plus one connection-string accessor. Because the values are Const,
    ''' they are copied into callers when those are compiled, so any other assembly reading them
    ''' must be rebuilt to see a change.
    ''' </summary>
    Public Module Config
        ''' <summary>
        ''' Character limits for summary text; nothing here enforces them, and callers read them as
        ''' plain integers.
        ''' </summary>
        Public Const SummaryLoadChars As Integer = 1500
        Public Const SummaryCharsRepetedXTimes As Integer = 50
        ''' <summary>
        ''' Fixed default identifiers; changing one changes the default picked up by every caller
        ''' that reads it.
        ''' </summary>
        Public Const DEFAULT_ID_NACIONALIDADE As Integer = 620
        Public Const DEFAULT_ID_FORMACAO_ACADEMICA As Integer = 13
        Public Const DEFAULT_ID_PROFISSAO As Integer = 9998
        Public Const DEFAULT_ID_SITUACAO_EMPREGO As Integer = 8
        Public Const DEFAULT_ID_SUBSIDIO_ENTIDADE As Integer = 1
        Public Const CHAR_LIMIT_TO_TEXT_TO_CRYSTALREPORTS As Integer = 65000
        ''' <summary>
        ''' 4194304 bytes is 4 × 1024 × 1024, so the 4MB here is binary: a 4,000,000-byte file is
        ''' still below it.
        ''' </summary>
        Public Const MAX_BYTES_FOR_UPLOAD As Integer = 4194304 '4MB
        Public Const APP_NAME As String = "INOVARALUNOS"

        ''' <summary>
        ''' Builds the users connection string through the SubSonic helper on each call. Nothing is
        ''' cached here, so every caller gets whatever that helper returns at that moment.
        ''' </summary>
        Public Function UtilizadoresCnnStr() As String
            Return InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores
        End Function
    End Module

    ''' <summary>
    ''' School-specific switches and special cases. Apart from the municipality checks, the semester
    ''' check, Licenciatura and UsaAreaFinanceira, members ask a freshly built
    ''' ConfigInovarAlunosManager. Overloads taking a nif target that school instead of the one in
    ''' application state.
    ''' </summary>
    Public Class SingularCases
        Public Shared Function Municipios_IsReportDisponivel(ByVal report As InovarMais.Core.Web.UserControlBase, ByVal pkAno As Integer) As Boolean
            Dim EscolaHelper As ApplicationHelperEscola = ApplicationHelper.GetFromApplication.Escola

            ' Trim copes with padded codes, but the comparison is otherwise an exact string match.
            ' The rule only fires for a municipalized school whose trimmed code is literally
            ' "113", and AndAlso means the code is read only when Municipalizada is True.
            If EscolaHelper.Municipalizada AndAlso EscolaHelper.CodigoMunicipio.Trim = "113" Then
                ' Not applies to each Is test, so the result is False for an EB007 report in any
                ' year, and for an EB017 report only when pkAno is 8. Example: EB017 with pkAno 7
                ' gives True, and with pkAno 8 gives False. The tests compare exact runtime types,
                ' so a subclass of either report is not excluded.
                Return Not report.GetType Is GetType(EnsinoBasico.EB007) AndAlso Not (report.GetType Is GetType(EnsinoBasico.EB017) AndAlso pkAno = 8)
            Else
                ' Outside that municipality every report is available, whatever pkAno is.
                Return True
            End If
        End Function

        ''' <summary>
        ''' List-level counterpart of the check above, changing the given list in place. It removes
        ''' only EB007 entries, matched by exact runtime type. EB017 stays in the list, since no
        ''' year is available here.
        ''' </summary>
        Public Shared Sub Municipios_VisibilidadeRelatorios(Of T)(ByRef reports As List(Of T))
            Dim helper As ApplicationHelperEscola = ApplicationHelper.GetFromApplication.Escola
            If helper.Municipalizada AndAlso helper.CodigoMunicipio.Trim = "113" Then
                reports.RemoveAll(Function(x) x.GetType Is GetType(EnsinoBasico.EB007))
            End If
        End Sub

        ''' <summary>
        ''' Current-school manager: reads the NIF from application state and builds a new manager on
        ''' every call. Each switch that uses it therefore pays that construction cost and carries
        ''' no state over from earlier calls.
        ''' </summary>
        Public Shared Function GetManager() As InovarServices.ConfigInovarAlunosManager
            Return GetManager(ApplicationHelper.GetFromApplication.Escola.NIF)
        End Function

        ''' <summary>
        ''' Used by the nif overloads below, letting code query another school's configuration
        ''' without touching application state.
        ''' </summary>
        Public Shared Function GetManager(ByVal nif As String) As InovarServices.ConfigInovarAlunosManager
            Return New InovarServices.ConfigInovarAlunosManager(nif)
        End Function

        Public Shared Function EscolaUsaSemestresComAcessoSession() As Boolean
            ' Uses the integer form of the session's school year, so the answer follows whichever
            ' year the user has selected.
            Return EscolaUsaSemestres(SessionHelper.GetFromSession.AnoLectivo.Inteiro)
        End Function

        Public Shared Function EscolaUsaSemestres(ByVal ano As Integer) As Boolean
            ' The Escola record is constructed with the fixed argument 1 on every call,
            ' independent of the school in application state.
            Dim configinovarident As New InovarDal.DALIDENT.Escola((1))
            ' Both conditions must hold. With AnoInicialSemestres 2020 and UsaSemestres True, ano
            ' 2019 gives False and 2020 gives True; if UsaSemestres is False, the year never
            ' matters.
            Return (ano >= configinovarident.AnoInicialSemestres) AndAlso configinovarident.UsaSemestres
        End Function

        Public Shared Function DTApenasJustificaFaltasDaTurma() As Boolean
            Return GetManager.DTApenasJustificaFaltasDaTurma
        End Function

        Public Shared Function PontualidadeSumarioPermitida() As Boolean
            ' Passes True for okperfil, so this equals calling the overload below with True.
            Return GetManager.PontualidadeSumarioPermitida(True)
        End Function

        Public Shared Function PontualidadeSumarioPermitida(ByVal okperfil As Boolean) As Boolean
            Return GetManager.PontualidadeSumarioPermitida(okperfil)
        End Function

        Public Shared Function ApagarSumariosNaoPontualidade() As Boolean
            ' Passes the session user's administrator flag through, so the answer can differ
            ' between users of the same school.
            Return GetManager.ApagarSumariosNaoPontualidade(SessionHelper.GetFromSession.User.E_Administrador)
        End Function

        Public Shared Function MarcarSumarioExistenteComoPontualidade() As Boolean
            Return GetManager.MarcarSumarioExistenteComoPontualidade()
        End Function

        Public Shared Function VeCarecterizacao(ByVal idTurma As Integer) As Boolean
            Dim Session As SessionHelper = SessionHelper.GetFromSession
            ' All three user flags are evaluated before the manager call, and E_DirectorTurma is
            ' asked about the same idTurma being checked.
            Return GetManager.VeCarecterizacao(idTurma, Session.User.E_Administrador, Session.User.E_DirectorTurma(idTurma), Session.User.E_INOVAR)
        End Function

        Public Shared Function SincronizacaoFaltasSige() As Boolean
            ' Passes the session user's E_INOVAR flag, so the result depends on who is signed in.
            Return GetManager.SincronizacaoFaltasSige(SessionHelper.GetFromSession.User.E_INOVAR)
        End Function

        Public Shared Function MostraApelido() As Boolean
            Return GetManager.MostraApelido()
        End Function

        Public Shared Function EB056ComECTPAF() As Boolean
            Return GetManager.EB056ComECTPAF
        End Function

        Public Shared Function Licenciatura() As Boolean
            ' Reads SubSistema directly rather than the per-school manager, so there is no nif
            ' overload for it.
            Return InovarServices.SubSistema.ELicenciatura
        End Function

        Public Shared Function CarregaApenasAlgunsCursosSecundario() As Boolean
            Return GetManager.CarregaApenasAlgunsCursosSecundario()
        End Function

        Public Shared Function EscolaContextoEmpresarial() As Boolean
            Return GetManager.EscolaContextoEmpresarial
        End Function

        Public Shared Function DTeditaAcoesDisciplinaresTurma() As Boolean
            Return GetManager.DTeditaAcoesDisciplinaresTurma()
        End Function

        Public Shared Function DTeditaAcoesDisciplinaresTurma(ByVal nif As String) As Boolean
            Return GetManager(nif).DTeditaAcoesDisciplinaresTurma()
        End Function

        Public Shared Function UsaAreaFinanceira() As Boolean
            ' Decided by UtilsNewLayout's billing-access check, not by the manager.
            Return UtilsNewLayout.TemAcessoFaturacao
        End Function

        Public Shared Function ExportacaoSIGE_BotaoFiliacao() As Boolean
            Return GetManager.ExportacaoSIGE_BotaoFiliacao()
        End Function

        Public Shared Function UsaExportacaoHorariosSIGE_V2() As Boolean
            Return GetManager.UsaExportacaoHorariosSIGE_V2
        End Function

        Public Shared Function UsaExportacaoHorariosSIGE_V2(ByVal nif As String) As Boolean
            Return GetManager(nif).UsaExportacaoHorariosSIGE_V2
        End Function

        Public Shared Function PodeEditarNumeroProcessoNovoAluno() As Boolean
            Return GetManager.PodeEditarNumeroProcessoNovoAluno()
        End Function

        Public Shared Function UsaMX_CEF_Manual() As Boolean
            ' Session-year form. The overload below takes both the school and the year explicitly
            ' and reads nothing from the session.
            Return GetManager.UsaMX_CEF_Manual(SessionHelper.GetFromSession.AnoLectivo.Inteiro)
        End Function

        Public Shared Function UsaMX_CEF_Manual(ByVal NIF As String, ByVal AnoLectivo As Integer) As Boolean
            Return GetManager(NIF).UsaMX_CEF_Manual(AnoLectivo)
        End Function

        ''' <summary>
        ''' School-identity switch: one manager member for the current school. Most switches that
        ''' follow share this shape, and a nif overload, where present, asks the same member for the
        ''' named school.
        ''' </summary>
        Public Shared Function ColegioClaret() As Boolean
            Return GetManager.ColegioClaret
        End Function

        Public Shared Function SecundariaAmarante() As Boolean
            Return GetManager.SecundariaAmarante()
        End Function

        Public Shared Function ColegioGaia() As Boolean
            Return GetManager.ColegioGaia
        End Function

        Public Shared Function InstitutoMultimedia() As Boolean
            Return GetManager.InstitutoMultimedia
        End Function

        Public Shared Function TellaLix() As Boolean
            Return GetManager.TellaLix
        End Function

        Public Shared Function AngraDoHeroismo() As Boolean
            Return GetManager.AngraDoHeroismo
        End Function

        Public Shared Function ElreDex() As Boolean
            Return GetManager.ElreDex
        End Function

        Public Shared Function SolviRio() As Boolean
            Return GetManager.SolviRio()
        End Function

        Public Shared Function Elrinia() As Boolean
            Return GetManager.Elrinia
        End Function

        Public Shared Function ColegioRalvoVan() As Boolean
            Return GetManager.ColegioRalvoVan()
        End Function

        Public Shared Function ColegioRalvoVan(ByVal nif As String) As Boolean
            Return GetManager(nif).ColegioRalvoVan()
        End Function

        Public Shared Function ColegioDrarafen() As Boolean
            Return GetManager.ColegioDrarafen
        End Function

        Public Shared Function ColegioWelvoTix() As Boolean
            Return GetManager.ColegioWelvoTix
        End Function

        Public Shared Function ColegioAmorDeus() As Boolean
            Return GetManager.ColegioAmorDeus
        End Function

        Public Shared Function ColegioEvbeNo() As Boolean
            Return GetManager.ColegioEvbeNo
        End Function

        Public Shared Function ColegioEvbeNo(ByVal nif As String) As Boolean
            Return GetManager(nif).ColegioEvbeNo
        End Function

        ''' <summary>
        ''' Only a nif form exists for this switch, as for CymeRix and Municipio_CasteloBranco, so
        ''' callers must always name the school.
        ''' </summary>
        Public Shared Function ColegioFenneLio(ByVal nif As String) As Boolean
            Return GetManager(nif).ColegioFenneLio
        End Function

        Public Shared Function AgrupEscolasPrado() As Boolean
            Return GetManager.AgrupEscolasPrado
        End Function

        Public Shared Function EscolaSecundariaVilaVerde() As Boolean
            Return GetManager.EscolaSecundariaVilaVerde
        End Function

        Public Shared Function AgrupEscolasDrEvraZo() As Boolean
            Return GetManager.AgrupEscolasDrEvraZo()
        End Function

        Public Shared Function AgrupEscolasTemplarios() As Boolean
            Return GetManager.AgrupEscolasTemplarios()
        End Function

        Public Shared Function CymeRix(ByVal nif As String) As Boolean
            Return GetManager(nif).CymeRix()
        End Function

        Public Shared Function AgrupamentoEscolasPacoDeArcos() As Boolean
            Return GetManager.AgrupamentoEscolasPacoDeArcos()
        End Function

        Public Shared Function AgrupamentoEscolasPacoDeArcos(ByVal nif As String) As Boolean
            Return GetManager(nif).AgrupamentoEscolasPacoDeArcos()
        End Function

        Public Shared Function AgrupamentoEscolasCalraRio() As Boolean
            Return GetManager.AgrupamentoEscolasCalraRio
        End Function

        Public Shared Function AgrupamentoEscolasCalraRio(ByVal nif As String) As Boolean
            Return GetManager(nif).AgrupamentoEscolasCalraRio
        End Function

        Public Shared Function AgrupamentoEscolasAver_o_Mar() As Boolean
            Return GetManager.AgrupamentoEscolasAver_o_Mar
        End Function

        Public Shared Function AgrupamentoEscolasAver_o_Mar(ByVal nif As String) As Boolean
            Return GetManager(nif).AgrupamentoEscolasAver_o_Mar
        End Function

        Public Shared Function AgrupamentoEscolasIxnezoFreire() As Boolean
            Return GetManager.AgrupamentoEscolasIxnezoFreire()
        End Function

        Public Shared Function AgrupamentoEscolasIxnezoFreire(ByVal nif As String) As Boolean
            Return GetManager(nif).AgrupamentoEscolasIxnezoFreire()
        End Function

        Public Shared Function ExtSantaMargarida() As Boolean
            Return GetManager.ExtSantaMargarida
        End Function

        Public Shared Function ColegioSELRIDOR() As Boolean
            Return GetManager.ColegioSELRIDOR
        End Function

        Public Shared Function ColegioSELRIDOR(ByVal nif As String) As Boolean
            Return GetManager(nif).ColegioSELRIDOR
        End Function

        Public Shared Function AssociacaoBRIVIZO() As Boolean
            Return GetManager.AssociacaoBRIVIZO()
        End Function

        Public Shared Function AssociacaoBRIVIZO(ByVal nif As String) As Boolean
            Return GetManager(nif).AssociacaoBRIVIZO()
        End Function

        Public Shared Function EscolaSecundariaEvteRo() As Boolean
            Return GetManager.EscolaSecundariaEvteRo
        End Function

        Public Shared Function EscolaSecundariaEvteRo(ByVal nif As String) As Boolean
            Return GetManager(nif).EscolaSecundariaEvteRo
        End Function

        Public Shared Function EscolaProfissionalMoita() As Boolean
            Return GetManager.EscolaProfissionalMoita
        End Function

        Public Shared Function EscolaProfissionalMoita(ByVal nif As String) As Boolean
            Return GetManager(nif).EscolaProfissionalMoita
        End Function

        Public Shared Function EscolaProfissionalValongo() As Boolean
            Return GetManager.EscolaProfissionalValongo()
        End Function

        Public Shared Function EscolaN1Gondomar() As Boolean
            Return GetManager.EscolaN1Gondomar
        End Function

        Public Shared Function Meltevia() As Boolean
            Return GetManager.Meltevia()
        End Function

        Public Shared Function Meltevia(ByVal nif As String) As Boolean
            Return GetManager(nif).Meltevia
        End Function

        Public Shared Function Mozambique() As Boolean
            Return GetManager.Mozambique
        End Function

        Public Shared Function Mozambique(ByVal nif As String) As Boolean
            Return GetManager(nif).Mozambique
        End Function

        Public Shared Function ESCamoes() As Boolean
            Return GetManager.ESCamoes()
        End Function

        Public Shared Function ESCamoes(ByVal nif As String) As Boolean
            Return GetManager(nif).ESCamoes()
        End Function

        Public Shared Function TimorLeste() As Boolean
            Return GetManager.TimorLeste()
        End Function

        Public Shared Function TimorLeste(ByVal nif As String) As Boolean
            Return GetManager(nif).TimorLeste()
        End Function

        Public Shared Function ObraLorAngola() As Boolean
            Return GetManager.ObraLorAngola()
        End Function

        Public Shared Function ObraLorAngola(ByVal nif As String) As Boolean
            Return GetManager(nif).ObraLorAngola()
        End Function

        Public Shared Function ColegioGalnozoAngola() As Boolean
            Return GetManager.ColegioGalnozoAngola
        End Function

        ''' <summary>
        ''' This Kids switch has no nif overload, unlike the Angola switch on either side of it.
        ''' </summary>
        Public Shared Function ColegioGalnozoKids() As Boolean
            Return GetManager.ColegioGalnozoKids
        End Function

        Public Shared Function ColegioGalnozoAngola(ByVal nif As String) As Boolean
            Return GetManager(nif).ColegioGalnozoAngola
        End Function

        Public Shared Function FendaToAngola() As Boolean
            Return GetManager.FendaToAngola
        End Function

        Public Shared Function FendaToAngola(ByVal nif As String) As Boolean
            Return GetManager(nif).FendaToAngola
        End Function

        Public Shared Function EscolaPortuguesaLuanda() As Boolean
            Return GetManager.EscolaPortuguesaLuanda
        End Function

        Public Shared Function EscolaPortuguesaLuanda(ByVal nif As String) As Boolean
            Return GetManager(nif).EscolaPortuguesaLuanda
        End Function

        ''' <summary>
        ''' Validation-bypass switches for identity documents, NIF and postal code, each read
        ''' separately from the current school's manager.
        ''' </summary>
        Public Shared Function IgnoraValidacaoDocIDent() As Boolean
            Return GetManager.IgnoraValidacaoDocIDent
        End Function

        Public Shared Function IgnoraValidacaoNIF() As Boolean
            Return GetManager.IgnoraValidacaoNIF()
        End Function

        Public Shared Function IgnoraValidacaoCodigoPostal() As Boolean
            Return GetManager.IgnoraValidacaoCodigoPostal()
        End Function

        Public Shared Function Municipio_CasteloBranco(ByVal nif As String) As Boolean
            Return GetManager(nif).Municipio_CasteloBranco
        End Function

        ''' <summary>
        ''' UsaCandidaturas and UsaCandidaturasV2 call separate manager members, so each is read on
        ''' its own.
        ''' </summary>
        Public Shared Function UsaCandidaturas() As Boolean
            Return GetManager.UsaCandidaturas()
        End Function

        Public Shared Function UsaCandidaturas(ByVal nif As String) As Boolean
            Return GetManager(nif).UsaCandidaturas
        End Function

        Public Shared Function UsaCandidaturasV2() As Boolean
            Return GetManager.UsaCandidaturasV2()
        End Function

        Public Shared Function UsaCandidaturasV2(ByVal nif As String) As Boolean
            Return GetManager(nif).UsaCandidaturasV2()
        End Function

        Public Shared Function UsaDiretor() As Boolean
            Return GetManager.UsaDiretor
        End Function

        Public Shared Function UsaDiretor(ByVal nif As String) As Boolean
            Return GetManager(nif).UsaDiretor
        End Function

        Public Shared Function Cargos_AdicionarAlunosSemMatricula() As Boolean
            Return GetManager.Cargos_AdicionarAlunosSemMatricula
        End Function

        Public Shared Function Cargos_AdicionarAlunosSemMatricula(ByVal nif As String) As Boolean
            Return GetManager(nif).Cargos_AdicionarAlunosSemMatricula
        End Function

        Public Shared Function UsaTiposDocumentoExtraAngola() As Boolean
            Return GetManager.UsaTiposDocumentoExtraAngola
        End Function

        Public Shared Function UsaTiposDocumentoExtraAngola(ByVal nif As String) As Boolean
            Return GetManager(nif).UsaTiposDocumentoExtraAngola
        End Function

        Public Shared Function Zenvolia() As Boolean
            Return GetManager.Zenvolia()
        End Function

        Public Shared Function Cursos9128_2024() As Boolean
            Return GetManager.Cursos9128_2024()
        End Function

        Public Shared Function UsaAtividadesExtra() As Boolean
            Return GetManager.UsaAtividadesExtra()
        End Function

        Public Shared Function UsaSintesesParametros() As Boolean
            Return GetManager.UsaSintesesParametros()
        End Function

        Public Shared Function AERalreVia() As Boolean
            Return GetManager.AERalreVia()
        End Function

        Public Shared Function SumariosProfissionalAoDomingo() As Boolean
            Return GetManager.SumariosProfissionalAoDomingo()
        End Function

        Public Shared Function EscolaProfissionalSico() As Boolean
            Return GetManager.EscolaProfissionalSico()
        End Function

        ''' <summary>
        ''' This switch and SMSEnvioApenasPorSupervisor are plain reads; SMSEnvioPermitido below
        ''' combines the second with the session user.
        ''' </summary>
        Public Shared Function SMSEnvioAutomaticoFaltasPeloSumario() As Boolean
            Return GetManager.SMSEnvioAutomaticoFaltasPeloSumario()
        End Function

        Public Shared Function SMSEnvioApenasPorSupervisor() As Boolean
            Return GetManager.SMSEnvioApenasPorSupervisor()
        End Function

        ''' <summary>
        ''' When only supervisors may send, the caller's permitirEnvio is ignored and the session
        ''' user's administrator flag decides; otherwise permitirEnvio is returned unchanged.
        ''' Example: with supervisor-only on, permitirEnvio True and a non-administrator gives
        ''' False; with it off, permitirEnvio False gives False even for an administrator.
        ''' </summary>
        Public Shared Function SMSEnvioPermitido(ByVal permitirEnvio As Boolean) As Boolean
            If SMSEnvioApenasPorSupervisor() Then
                Return SessionHelper.GetFromSession.User.E_Administrador
            Else
                Return permitirEnvio
            End If
        End Function

        Public Shared Function ColegioModerno() As Boolean
            Return GetManager.ColegioModerno()
        End Function

        Public Shared Function UsaTabIdentificacaoOutrosDados() As Boolean
            ' OrElse stops at the first True, so ColegioModerno is only consulted, and only
            ' builds its manager, when ColegioRalvoVan is False.
            Return ColegioRalvoVan() OrElse ColegioModerno()
        End Function

        Public Shared Function UsaHorarioBlazor() As Boolean
            Return GetManager.UsaHorarioBlazor()
        End Function

        Public Shared Function DTPodeEditarSinteses() As Boolean
            Return GetManager.DTPodeEditarSinteses()
        End Function

        Public Shared Function DTPodeEditarSintesesDocentes() As Boolean
            Return GetManager.DTPodeEditarSintesesDocentes()
        End Function

        Public Shared Function EscolaProfissionalIxtalor() As Boolean
            Return GetManager.EscolaProfissionalIxtalor()
        End Function

        Public Shared Function EvlaLor() As Boolean
            Return GetManager.EvlaLor()
        End Function

        Public Shared Function IsIPTL() As Boolean
            Return GetManager.IsIPTL()
        End Function

        Public Shared Function IsMELVAREN() As Boolean
            Return GetManager.IsMELVAREN()
        End Function

        ''' <summary>
        ''' nif form of the preceding switch, asking the same member for a named school.
        ''' </summary>
        Public Shared Function IsMELVAREN(ByVal nif As String) As Boolean
            Return GetManager(nif).IsMELVAREN()
        End Function

        ''' <summary>
        ''' Resource-management switch for the current school; like the others, it builds its
        ''' manager from application state at call time.
        ''' </summary>
        Public Shared Function UsaGestaoRecursos() As Boolean
            Return GetManager.UsaGestaoRecursos()
        End Function

    End Class
End Namespace
