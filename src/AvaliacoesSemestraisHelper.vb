' Decides whether evaluations, syntheses and proposals are locked for a turma and period, and
' stores the date after which proposals lock. Each check builds its own MomentosDeAvaliacaoHelper
' and reads that period's extra config through GetConfigExtra. Most checks also compare the period
' with the active moment: an intercalar period is compared through its IdOrganizacaoPeriodoBase,
' and any other period through its own id. Proposal locking depends on time: it takes effect once
' Now passes BloquearPropostasData, which SaveDatasBloquearPropostas writes back into the turma's
' semester configuration.
Imports InovarDal
Public Class AvaliacoesSemestraisHelper

    Public Shared PeriodoAtivoColor As Drawing.Color = Drawing.Color.FromArgb(227, 239, 255)

    ''' <summary>
    ''' Non-intercalar form: passes False to the full overload below.
    ''' </summary>
    Public Shared Sub SaveDatasBloquearPropostas(idTurma As Integer, idPeriodo As Integer, data As Date?, user As String, ip As String)
        SaveDatasBloquearPropostas(False, idTurma, idPeriodo, data, user, ip)
    End Sub

    ''' <summary>
    ''' Import needs a turma that uses proposals and a period that is not flagged Bloquear. A period
    ''' with no extra config counts as allowed, and a vocational turma ignores the flag. For
    ''' example, UsaPropostas True, Bloquear True and a vocational turma returns True.
    ''' </summary>
    Public Shared Function CanImportarPropostas(idTurma As Integer, periodo As Integer) As Boolean
        Dim momentosHelper As New MomentosDeAvaliacaoHelper(idTurma)

        If Not momentosHelper.UsaPropostas() Then
            Return False
        End If

        Dim configComplementares = momentosHelper.GetConfigExtra(periodo)

        If configComplementares Is Nothing Then
            Return True
        End If

        Dim bloquear = configComplementares.Bloquear

        If bloquear AndAlso IsTurmaVocacional(idTurma) Then
            bloquear = False
        End If

        Return Not bloquear
    End Function

    ''' <summary>
    ''' A period id that is not in configSemestre reports unlocked. If the period is not the active
    ''' moment, it is locked. Otherwise BloquearSinteses decides, and a missing extra config means
    ''' unlocked. For example, an intercalar period with base 2 while moment 3 is active returns
    ''' True.
    ''' </summary>
    Public Shared Function SintesesBloqueadas(app As InovarMais.Core.Shared.AppItem, idTurma As Integer, periodo As Integer) As Boolean
        Dim momentosHelper As New MomentosDeAvaliacaoHelper(idTurma, app)

        Dim momentoAtivo = momentosHelper.GetMomentoAtivo()
        Dim periodoToConsiderar = momentosHelper.configSemestre.Periodos.FirstOrDefault(Function(x) x.Id = periodo)

        If periodoToConsiderar Is Nothing Then
            Return False
        End If

        ' An intercalar period follows its base period, so it stays editable only while that base
        ' moment is active.
        If periodoToConsiderar.Intercalar AndAlso momentoAtivo.Id <> periodoToConsiderar.IdOrganizacaoPeriodoBase Then
            Return True
        End If

        If Not periodoToConsiderar.Intercalar AndAlso momentoAtivo.Id <> periodo Then
            Return True
        End If

        Dim configComplementares = momentosHelper.GetConfigExtra(periodo)

        If configComplementares Is Nothing Then
            Return False
        End If

        Return configComplementares.BloquearSinteses
    End Function

    ''' <summary>
    ''' Same check with the app fixed to EnsinoBasico.
    ''' </summary>
    Public Shared Function SintesesBloqueadas(idTurma As Integer, periodo As Integer) As Boolean
        Return SintesesBloqueadas(InovarMais.Core.Shared.AppItem.EnsinoBasico, idTurma, periodo)
    End Function

    ''' <summary>
    ''' A vocational turma is never locked. The missing-config check comes before the active-moment
    ''' check here, so a period with no extra config reports unlocked even when it is not the active
    ''' moment, unlike SintesesBloqueadas.
    ''' </summary>
    Public Shared Function AvaliacoesBloqueadas(idTurma As Integer, periodo As Integer) As Boolean
        If IsTurmaVocacional(idTurma) Then
            Return False
        End If

        Dim momentosHelper As New MomentosDeAvaliacaoHelper(idTurma)

        Dim configComplementares = momentosHelper.GetConfigExtra(periodo)

        If configComplementares Is Nothing Then
            Return False
        End If

        Dim momentoAtivo = momentosHelper.GetMomentoAtivo()
        Dim periodoToConsiderar = momentosHelper.configSemestre.Periodos.FirstOrDefault(Function(x) x.Id = periodo)

        If periodoToConsiderar Is Nothing Then
            Return False
        End If

        If periodoToConsiderar.Intercalar AndAlso momentoAtivo.Id <> periodoToConsiderar.IdOrganizacaoPeriodoBase Then
            Return True
        End If

        If Not periodoToConsiderar.Intercalar AndAlso momentoAtivo.Id <> periodo Then
            Return True
        End If

        ' The period is the active moment, so only the stored Bloquear flag decides.
        Return configComplementares.Bloquear
    End Function

    ''' <summary>
    ''' Returns an empty string once proposals are already locked. Otherwise the message varies with
    ''' whether the turma's course has criteria for that school year and for the moment's
    ''' IdOrganizacao.
    ''' </summary>
    Public Shared Function GetMensagemIfPropostasNaoBloqueadas(pkTurma As Integer, anoLetivo As Integer, momento As IdentOrmModel.OrganizacaoPeriodo) As String
        If PropostasBloqueadas(pkTurma, momento.Id) Then
            Return String.Empty
        End If

        Dim pkCurso = New InovarServices.EnsinoBasico.CurriculosService().DaPKCursoPelaTurma(pkTurma)
        Dim cursoPossuiCriterios = DataAcessFactorys.CriteriosFactory.ExistCriteriosNoCurso(pkCurso, anoLetivo, momento.IdOrganizacao, InovarMais.Core.Shared.AppItem.EnsinoBasico)

        Return UtilsNewLayout.GetMensagemPropostasNaoBloqueadas(cursoPossuiCriterios)
    End Function

    ''' <summary>
    ''' Uses only the date and ignores Bloquear and the active moment. The comparison is strict:
    ''' with a date of 10:00, Now at 10:00 is unlocked and 10:01 is locked. A Nothing date never
    ''' locks.
    ''' </summary>
    Public Shared Function PropostasBloqueadas(idTurma As Integer, periodo As Integer) As Boolean
        Dim momentosHelper As New MomentosDeAvaliacaoHelper(idTurma)

        Dim configComplementares = momentosHelper.GetConfigExtra(periodo)

        If configComplementares Is Nothing Then
            Return False
        End If

        Return (configComplementares.BloquearPropostasData.HasValue AndAlso Now > configComplementares.BloquearPropostasData.Value)
    End Function

    ''' <summary>
    ''' Combines AvaliacoesBloqueadas with PropostasBloqueadas. The vocational exemption only clears
    ''' the Bloquear flag: a past moment or an expired proposal date still locks a vocational turma.
    ''' </summary>
    Public Shared Function AvaliacoesOuPropostasBloqueadas(idTurma As Integer, periodo As Integer) As Boolean
        Dim momentosHelper As New MomentosDeAvaliacaoHelper(idTurma)

        Dim configComplementares = momentosHelper.GetConfigExtra(periodo)

        If configComplementares Is Nothing Then
            Return False
        End If

        Dim bloquear = configComplementares.Bloquear

        If bloquear AndAlso IsTurmaVocacional(idTurma) Then
            bloquear = False
        End If

        Dim momentoAtivo = momentosHelper.GetMomentoAtivo()
        Dim periodoToConsiderar = momentosHelper.configSemestre.Periodos.FirstOrDefault(Function(x) x.Id = periodo)

        If periodoToConsiderar Is Nothing Then
            Return False
        End If

        If periodoToConsiderar.Intercalar AndAlso momentoAtivo.Id <> periodoToConsiderar.IdOrganizacaoPeriodoBase Then
            Return True
        End If

        If Not periodoToConsiderar.Intercalar AndAlso momentoAtivo.Id <> periodo Then
            Return True
        End If

        ' Reached only for the active moment, where either the flag or the expired date is enough.
        Return bloquear OrElse (configComplementares.BloquearPropostasData.HasValue AndAlso Now > configComplementares.BloquearPropostasData.Value)
    End Function

    ''' <summary>
    ''' When apenas3periodo is True, only periodoClassico 3 can qualify. Otherwise UtilService
    ''' decides, given whether evaluations for idPeriodo are locked.
    ''' </summary>
    Public Shared Function RetificacaoAverbamentosDisponivel(idTurma As Integer, idPeriodo As Integer, periodoClassico As Integer, apenas3periodo As Boolean) As Boolean
        If apenas3periodo AndAlso periodoClassico <> 3 Then
            Return False
        End If

        Dim utilService = New InovarServices.EnsinoBasico.UtilService()
        Dim bloquear = AvaliacoesBloqueadas(idTurma, idPeriodo)

        Return utilService.RetificacaoAverbamentosDisponivel(idTurma, periodoClassico, bloquear)
    End Function

    ''' <summary>
    ''' Levels are read from the matricula, not from the turma as in IsTurmaVocacional. Vocational
    ''' always allows. Any other level is refused when the period is flagged Bloquear. Otherwise it
    ''' is allowed in period 3, for a PIEF student, or for the profissional level.
    ''' </summary>
    Public Shared Function CheckPermiteAverbamento(idTurma As Integer, idPeriodo As Integer, periodoClassico As Integer, pkMatricula As Integer) As Boolean
        Dim sess = SessionHelper.GetFromSession()
        Dim dadosExtraService = New InovarServices.DadosExtraTurmaService()
        Dim matriculaService = New InovarServices.EnsinoBasico.MatriculaService()

        Dim turmaServiceNovoLayout = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()
        ' Queried once per NivelEnsino below, each time returning whether the matricula belongs to
        ' that level.
        Dim isTurmaDoNivel = turmaServiceNovoLayout.VerificaNivelPelaMatricula(pkMatricula)

        If isTurmaDoNivel(InovarServices.EnsinoBasico.NivelEnsino.Vocacional) Then
            Return True
        End If

        Dim momentosHelper As New MomentosDeAvaliacaoHelper(idTurma)

        Dim configComplementares = momentosHelper.GetConfigExtra(idPeriodo)

        If configComplementares IsNot Nothing AndAlso configComplementares.Bloquear Then
            Return False
        End If

        Dim service = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService()

        Dim isPeriodo3 = (periodoClassico = 3)
        Dim checkAlunoPIEF = service.CheckAlunoPIEF(pkMatricula)
        Dim isProfissional = isTurmaDoNivel(InovarServices.EnsinoBasico.NivelEnsino.EnsinoProfissional)

        Return isPeriodo3 OrElse checkAlunoPIEF OrElse isProfissional
    End Function

    Public Shared Sub SaveDatasBloquearPropostasIntercalares(idTurma As Integer, idPeriodo As Integer, data As Date?, user As String, ip As String)
        SaveDatasBloquearPropostas(True, idTurma, idPeriodo, data, user, ip)
    End Sub

    ''' <summary>
    ''' Read-modify-write of the turma's whole ConfigTurmaAvaliacaoSemestres. Only the matching
    ''' period entry changes, and it is created when missing. Passing Nothing for data clears the
    ''' date, so PropostasBloqueadas reports False again.
    ''' </summary>
    Public Shared Sub SaveDatasBloquearPropostas(intercalar As Boolean, idTurma As Integer, idPeriodo As Integer, data As Date?, user As String, ip As String)
        Dim dadosExtraTurmaService = InovarServices.DadosExtraTurmaFactory.GetService(InovarMais.Core.Shared.AppItem.EnsinoBasico)
        Dim configs = dadosExtraTurmaService.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)

        Dim configTurmaPeriodo = configs.ConfigExtra.Find(Function(x) x.IdPeriodo = idPeriodo)
        If configTurmaPeriodo Is Nothing Then
            ' A new entry gets only IdPeriodo and the date, and its other settings stay at their
            ' defaults.
            configTurmaPeriodo = New DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
            configTurmaPeriodo.IdPeriodo = idPeriodo
            configs.ConfigExtra.Add(configTurmaPeriodo)
        End If

        configTurmaPeriodo.BloquearPropostasData = data

        ' Saves the full object, so other periods' entries are written back as they were read.
        dadosExtraTurmaService.Set(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma, configs, user, ip)
    End Sub

    ''' <summary>
    ''' The level is derived from the turma's year, not from a matricula.
    ''' </summary>
    Private Shared Function IsTurmaVocacional(idTurma As Integer) As Boolean
        Dim turmaServiceNovoLayout = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()
        Dim isTurmaDoNivel = turmaServiceNovoLayout.VerificaAnoTurmaPelaTurma(idTurma)

        Return isTurmaDoNivel(InovarServices.EnsinoBasico.NivelEnsino.Vocacional)
    End Function

    ''' <summary>
    ''' Binds all menu moments, showing Designacao with Id as value, and preselects momentoAtivoId.
    ''' </summary>
    Public Shared Sub SintesesFillMomentosComboBox(ByRef cmbMomentos As Gizmox.WebGUI.Forms.ComboBox, momentosHelper As MomentosDeAvaliacaoHelper, momentoAtivoId As Integer)
        Dim momentos = momentosHelper.GetAllMomentosParaMenu()


        Dim momentoAtivo = momentos.momentos.FirstOrDefault(Function(x) x.Id = momentoAtivoId)

        If momentoAtivo IsNot Nothing Then
            ' Changes the Designacao of the item object itself, not a copy made for display.
            momentoAtivo.Designacao += " (ativo)"
        End If

        cmbMomentos.DataSource = momentos.momentos
        cmbMomentos.DisplayMember = "Designacao"
        cmbMomentos.ValueMember = "Id"
        cmbMomentos.SelectedValue = momentoAtivoId
    End Sub

End Class
