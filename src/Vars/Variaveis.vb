' Fills the per-user session state after sign-in with the active school year, the optional
' professional-stream year, the user's identity and class lists, and each class's configuration.
' Most routines read the SessionHelper from session, change it, and store it back with
' SetToSession. CarregaSessionHelper sets the order: the year is loaded first because the user and
' class queries depend on AnoLectivo.Inteiro and the period dates. The professional-stream steps
' run only when the application config has TemProfissional set.
Imports InovarDestaques
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Helpers
Imports InovarMais.Core.Shared.Domain.Utilizador

Namespace Vars
Public Class Variaveis


    ''' <summary>
    ''' Runs the loaders in dependency order: the year first, then user data, which needs the year
    ''' and period dates, then class configuration, which checks the user's roles and name.
    ''' </summary>
    Public Shared Sub CarregaSessionHelper()
        CarregaAnoLectivo()

        ' The helper is read again after CarregaAnoLectivo has stored its own changes, so the
        ' contract flag is written on top of the loaded year.
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        oSessionHelper.HaveContract = True
        oSessionHelper.SetToSession()

        ' The professional year must be loaded before PreencheDadosUtilizador, which reads
        ' AnoLectivoProfissional.AnoLectivoInteiro for the professional director lists.
        If ApplicationHelper.GetFromApplication.Config.TemProfissional Then CarregaAnoLectivoProfissional()

        PreencheDadosUtilizador()

        ' Class configuration runs last because it tests User.Contem for the director and
        ' system-manager profiles and passes User.Nome, both filled by PreencheDadosUtilizador.
        CarregaConfiguracoesDasTurmasDoAnoLectivo()
        If ApplicationHelper.GetFromApplication.Config.TemProfissional Then CarregaConfiguracoesDasTurmasProfissionaisDoAnoLectivo()


    End Sub

    ''' <summary>
    ''' A year key already in session is kept; only a key of 0 is replaced by the school's active
    ''' year. For example, ID 0 with school 5 becomes DaPKAnoLectivoActivo(5), and every field below
    ''' is then refreshed from that record.
    ''' </summary>
    Public Shared Sub CarregaAnoLectivo()
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim oAnoLectivoService As New AnoLectivoService()
        Dim oApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        If oSessionHelper.AnoLectivo.ID = 0 Then
            oSessionHelper.AnoLectivo.ID = oAnoLectivoService.DaPKAnoLectivoActivo(oApplicationHelper.Escola.ID)
        End If

        ' The record is read by its key, and its values overwrite the session copy field by field.
        Dim oAnoLectivo As New InovarDal.DALIDENT.AnoLectivo(oSessionHelper.AnoLectivo.ID)

        With oSessionHelper.AnoLectivo
            .Inteiro = oAnoLectivo.Ano
            .Periodo = oAnoLectivo.PeriodoActivo
            .BloqueiaNumTurma = oAnoLectivo.BloquearNumOrdemTurma
            .DisponivelParaConsulta = oAnoLectivo.DisponivelParaConsulta

            ' A date is only written when the record has it; a missing date is reset to the
            ' 1 Jan 1900 default of an unset date, so no value from another year is kept.
            Dim semData As New DateTime(1900, 1, 1)
            If oAnoLectivo.P1DataInicioHasValue Then .Inicio1PGlobal = oAnoLectivo.P1DataInicio Else .Inicio1PGlobal = semData
            If oAnoLectivo.P1DataFimHasValue Then .Fim1PGlobal = oAnoLectivo.P1DataFim Else .Fim1PGlobal = semData
            If oAnoLectivo.P2DataInicioHasValue Then .Inicio2PGlobal = oAnoLectivo.P2DataInicio Else .Inicio2PGlobal = semData
            If oAnoLectivo.P2DataFimHasValue Then .Fim2PGlobal = oAnoLectivo.P2DataFim Else .Fim2PGlobal = semData
            If oAnoLectivo.P3DataInicioHasValue Then .Inicio3PGlobal = oAnoLectivo.P3DataInicio Else .Inicio3PGlobal = semData
            If oAnoLectivo.P3DataFimHasValue Then .Fim3PGlobal = oAnoLectivo.P3DataFim Else .Fim3PGlobal = semData

            If oAnoLectivo.P1DataFimIntercalarHasValue Then .Fim1PIntercalarGlobal = oAnoLectivo.P1DataFimIntercalar Else .Fim1PIntercalarGlobal = semData
            If oAnoLectivo.P2DataFimIntercalarHasValue Then .Fim2PIntercalarGlobal = oAnoLectivo.P2DataFimIntercalar Else .Fim2PIntercalarGlobal = semData
            If oAnoLectivo.P3DataFimIntercalarHasValue Then .Fim3PIntercalarGlobal = oAnoLectivo.P3DataFimIntercalar Else .Fim3PIntercalarGlobal = semData

            ' The display text is derived from the active period through the ToStringPeriodo
            ' extension.
            .PeriodoTexto = oAnoLectivo.PeriodoActivo.ToStringPeriodo()
        End With
        oSessionHelper.SetToSession()
    End Sub

    ''' <summary>
    ''' Picks the key: the school's active professional year when none is in session (ID 0),
    ''' otherwise the key already held. The overload then loads it.
    ''' </summary>
    Public Shared Sub CarregaAnoLectivoProfissional()
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim oApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        Dim oAnoLectivoProfissionalService As New InovarProfissionalDAL.DAL.AnoLectivoService

        If oSessionHelper.AnoLectivoProfissional.ID = 0 Then
            CarregaAnoLectivoProfissional(oAnoLectivoProfissionalService.DaPKAnoLectivoActivo(oApplicationHelper.Escola.ID))
        Else
            CarregaAnoLectivoProfissional(oSessionHelper.AnoLectivoProfissional.ID)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the basic year, a value missing from the record leaves the earlier session value in
    ''' place instead of resetting it. For example, when AnoHasValue is false, AnoLectivoInteiro
    ''' keeps whatever was there before.
    ''' </summary>
    Public Shared Sub CarregaAnoLectivoProfissional(PKAnoLectivo As Integer)
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        oSessionHelper.AnoLectivoProfissional.ID = PKAnoLectivo


        Dim oAnoLectivoProfissional As InovarProfissionalDAL.DAL.AnoLectivo

        oAnoLectivoProfissional = New InovarProfissionalDAL.DAL.AnoLectivo(oSessionHelper.AnoLectivoProfissional.ID)

        With oSessionHelper.AnoLectivoProfissional
            .AnoLectivoInteiro = If(oAnoLectivoProfissional.AnoHasValue, oAnoLectivoProfissional.Ano, .AnoLectivoInteiro)
            ' Blank or whitespace-only text counts as missing here.
            .AnoLectivoTexto = If(Not String.IsNullOrWhiteSpace(oAnoLectivoProfissional.AnoLectivoX), oAnoLectivoProfissional.AnoLectivoX, .AnoLectivoTexto)

            .AnoLectivoPeriodoActivo = If(oAnoLectivoProfissional.PeriodoActivoHasValue, oAnoLectivoProfissional.PeriodoActivo, .AnoLectivoPeriodoActivo)

            If oAnoLectivoProfissional.P1DataInicioHasValue Then .AnoLectivoInicio1Periodo = oAnoLectivoProfissional.P1DataInicio
            If oAnoLectivoProfissional.P1DataFimHasValue Then .AnoLectivoFim1Periodo = oAnoLectivoProfissional.P1DataFim
            If oAnoLectivoProfissional.P2DataInicioHasValue Then .AnoLectivoInicio2Periodo = oAnoLectivoProfissional.P2DataInicio
            If oAnoLectivoProfissional.P2DataFimHasValue Then .AnoLectivoFim2Periodo = oAnoLectivoProfissional.P2DataFim
            If oAnoLectivoProfissional.P3DataInicioHasValue Then .AnoLectivoInicio3Periodo = oAnoLectivoProfissional.P3DataInicio
            If oAnoLectivoProfissional.P3DataFimHasValue Then .AnoLectivoFim3Periodo = oAnoLectivoProfissional.P3DataFim

            ' Configuracoes do ciclo de estudos profissional
            If oAnoLectivoProfissional.BloquearNotasPelaAssiduidadeHasValue Then .ConfigBloquearNotasPelaAssiduidade = oAnoLectivoProfissional.BloquearNotasPelaAssiduidade
            If oAnoLectivoProfissional.ValorMinimoAssiduidadeParaNotasHasValue Then .ConfigValorMinimoAssiduidadeParaNotas = oAnoLectivoProfissional.ValorMinimoAssiduidadeParaNotas
            If oAnoLectivoProfissional.ValorMaximoFaltasParaNotasHasValue Then .ConfigValorMaximoFaltasParaNotas = oAnoLectivoProfissional.ValorMaximoFaltasParaNotas

            If oAnoLectivoProfissional.DisponivelParaConsultaHasValue Then .DisponivelParaConsulta = oAnoLectivoProfissional.DisponivelParaConsulta
        End With
        oSessionHelper.SetToSession()
    End Sub

    ''' <summary>
    ''' Class keys are fetched by the year integer, not the record key. A single
    ''' DadosExtraTurmaLookup tagged ENSINO_BASICO is built over all of them and shared by the check
    ''' below and every per-class load.
    ''' </summary>
    Public Shared Sub CarregaConfiguracoesDasTurmasDoAnoLectivo()
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim oTurmaService As New InovarServices.EnsinoBasico.TurmaService()
        Dim lista As List(Of Integer) = oTurmaService.Get_PKsTurmaAnoLectivo(oSessionHelper.AnoLectivo.Inteiro)

        Dim lookup = New DadosExtraTurmaLookup(lista.Select(Function(pk) Tuple.Create(InovarMais.Core.Shared.AppItem.ENSINO_BASICO, pk)))

        ' Only directors and system managers trigger the check for classes without dates. The
        ' caller IP is passed as an empty string when GetCallerIP returns Nothing.
        If oSessionHelper.User.Contem(AcessoMenusAlunos.Perfis.Director, AcessoMenusAlunos.Perfis.GestorDoSistema) Then
            If AnoLectivoTemDatas(oSessionHelper.AnoLectivo.ID) Then 'Para não verificar turmas sem datas quando ainda não há datas definidas para o ano lectivo
                Dim anoService As New InovarServices.EnsinoBasico.AnoLectivoService
                anoService.VerificaTurmasSemDatas(oSessionHelper.AnoLectivo.Inteiro, lista, lookup, oSessionHelper.User.Nome, If(UI.General.GetCallerIP(System.Web.HttpContext.Current.Request), ""))
            End If
        End If

        Dim oApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' Defaults come from the application config and are set before the loop fills the
        ' per-class entries.
        oSessionHelper.ConfigTurmaGlobal.DefinePorOmissao(oApplicationHelper.Config.CalculaAulasPelosSumarios, oApplicationHelper.Config.DatasSumariosRestritasAsDoHorario, oApplicationHelper.Config.UtilizamPropostas)

        For Each pkTurma As Integer In lista
            CarregaConfiguracoesDaTurma(pkTurma, lookup)
        Next

        oSessionHelper.SetToSession()
    End Sub

    ''' <summary>
    ''' True only when all six start and end dates of the three periods are set. The intermediate
    ''' end dates are not checked.
    ''' </summary>
    Private Shared Function AnoLectivoTemDatas(idAnoLectivo As Integer) As Boolean
        Dim anoLectivo As New InovarDal.DALIDENT.AnoLectivo(idAnoLectivo)

        Return anoLectivo.P1DataInicioHasValue AndAlso anoLectivo.P1DataFimHasValue _
            AndAlso anoLectivo.P2DataInicioHasValue AndAlso anoLectivo.P2DataFimHasValue _
            AndAlso anoLectivo.P3DataInicioHasValue AndAlso anoLectivo.P3DataFimHasValue
    End Function

    ''' <summary>
    ''' Drops any entry held for the class, then calls Get with the shared lookup. Nothing is stored
    ''' here, so the caller must call SetToSession, as both loaders do after their loops.
    ''' </summary>
    Public Shared Sub CarregaConfiguracoesDaTurma(pkTurma As Integer, lookup As DadosExtraTurmaLookup)
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        oSessionHelper.ConfigTurmaGlobal.Remove(pkTurma)

        oSessionHelper.ConfigTurmaGlobal.Get(pkTurma, lookup)
    End Sub

    ''' <summary>
    ''' The professional counterpart of the basic class loader, with keys taken from the
    ''' professional year integer and the lookup tagged PROFISSIONAL. There is no role check and no
    ''' check for classes without dates.
    ''' </summary>
    Public Shared Sub CarregaConfiguracoesDasTurmasProfissionaisDoAnoLectivo()
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim oTurmaService As New InovarProfissionalDAL.DAL.TurmaWebService()
        Dim lista As List(Of Integer) = oTurmaService.GetPKTurmas(oSessionHelper.AnoLectivoProfissional.AnoLectivoInteiro)

        Dim lookup = New DadosExtraTurmaLookup(lista.Select(Function(pk) Tuple.Create(InovarMais.Core.Shared.AppItem.PROFISSIONAL, pk)))

        ' The first and third defaults are fixed to False. Only the summaries-by-schedule setting
        ' comes from the professional config.
        oSessionHelper.ConfigTurmaProfissional.DefinePorOmissao(False, ApplicationHelper.GetFromApplication.Config_profissional.ConfigSumariosPeloHorarios, False)

        For Each pkTurmaProfissional As Integer In lista
            CarregaConfiguracoesDaTurmaProfissional(pkTurmaProfissional, lookup)
        Next

        oSessionHelper.SetToSession()
    End Sub

    Public Shared Sub CarregaConfiguracoesDaTurmaProfissional(pkTurma As Integer, lookup As DadosExtraTurmaLookup)
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        oSessionHelper.ConfigTurmaProfissional.Remove(pkTurma)

        oSessionHelper.ConfigTurmaProfissional.Get(pkTurma, lookup)
    End Sub

    ''' <summary>
    ''' Does nothing, and stores nothing, when the username is empty or the user has no roles.
    ''' Otherwise it fills the IDs, name and class lists in one pass.
    ''' </summary>
    Private Shared Sub PreencheDadosUtilizador()
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession()
        With (oSessionHelper)
            Dim user As String = .User.Username
            If user <> "" Then
                Dim RolesList As New List(Of String)
                RolesList.AddRange(Web.Security.Roles.GetRolesForUser(user))
                If RolesList.Count <> 0 Then
                    Dim ProfessorService As New InovarServices.EnsinoBasico.ProfessorService
                    Dim ProfessorServiceNovoLayout As New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout
                    ' The membership key is converted with CInt. All later lookups are keyed on
                    ' this user ID.
                    .User.ID = CInt(InovarMembership.GetUser(user).ProviderUserKey)

                    .User.Nome = UserNameCache.GetUserFullName(.User.ID)

                    .User.IDProfessor = ProfessorServiceNovoLayout.DaPKProfessorPeloPKUtilizador(.User.ID)
                    ' Keeps the teacher key of the signed-in user as a separate copy from
                    ' IDProfessor.
                    .User.IDProfessorInicioSessao = .User.IDProfessor

                    ' Falls back to the username when the cache has no full name.
                    If .User.Nome.NullOrEmpty() Then
                        .User.Nome = .User.Username
                    End If

                    ' Both director lists are looked up by teacher key and the basic year integer.
                    Dim TurmasProfessorDirectorDT As List(Of Integer) = ProfessorService.DaListaPKTurmasProfDT(.User.IDProfessor, .AnoLectivo.Inteiro)
                    .User.IDsTurmaDirectorTurma = TurmasProfessorDirectorDT
                    .User.IDsTurmaDirectorCurso = ProfessorService.DaListaPKTurmasProfDC(.User.IDProfessor, .AnoLectivo.Inteiro).ToList()

                    ' The adult-education list is built only when that subsystem exists and the
                    ' user is a teacher (key greater than 0).
                    If SubSistema.TemEfa AndAlso .User.IDProfessor > 0 Then
                        Dim EFAService As New InovarServices.EducacaoFormacaoAdultos.EFAService()
                        ' Takes the classes whose dates fall between the start of the 1st period
                        ' and the end of the 3rd, keeps those where this teacher is the mediator,
                        ' and Distinct removes repeated class IDs.
                        Dim turmas = InovarDal.DataAcessFactorys.EFAFactory.GetTurmas(.AnoLectivo.Inicio1PGlobal, .AnoLectivo.Fim3PGlobal).Where(Function(x) x.IdDocenteMediador = .User.IDProfessor)
                        Dim mediador = turmas.Select(Function(f) f.Id).Distinct.ToList
                        .User.IDsTurmaMediadorTurmaEFA = mediador
                    End If

                    ' The professional director lists use the professional year integer, so
                    ' CarregaAnoLectivoProfissional must have run first.
                    If SubSistema.TemProfissional() AndAlso .User.IDProfessor > 0 Then
                        .User.IDsTurmaDirectorTurmaProfissional = New InovarProfissionalDAL.DAL.TurmaWebService().GetTurmasDirectorTurmaNoAnoLectivo(.AnoLectivoProfissional.AnoLectivoInteiro, .User.IDProfessor)
                        .User.IDsTurmaDirectorCursoProfissional = New InovarProfissionalDAL.DAL.TurmaWebService().DaListaTurmasDirectorCursoNoAnoLectivo(.AnoLectivoProfissional.AnoLectivoInteiro, .User.IDProfessor)
                    End If

                    ' Roles are copied into Tipos only when MfaDocenteByPass is false. Otherwise
                    ' Tipos keeps its current value.
                    If Not .User.MfaDocenteByPass Then .User.Tipos = RolesList

                    .SetToSession()
                End If
            End If
        End With
    End Sub
End Class
End Namespace
