' Builds a per-student information sheet for one class as PDF or Word, with the guardian's address
' and only the current school year's grades. Print checks the session, sets the date range and
' opens an options dialog. The dialog passes the chosen options to Xpto, which copies them, plus
' session and school configuration, into fields. Xpto then starts a background task:
' ImprimirMapa051 logs access to guardian data, then calls ImprimeSinteses once per student to add
' one page each. When the task ends, MostrarPDFGerado either shows the stored error or publishes
' the pages and keeps the bytes in _pdf.
Imports Relatorios.Profissional.P51
Imports Relatorios.Profissional
Imports InovarServices
Imports InovarServices.GLOBAL_.Profissional
Imports InovarServices.Profissional
Imports InovarServices.SemestresProfissional.P051
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Shared
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD
Imports InovarProfissionalDAL

Public Class P051c
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

#Region "Propriedades privadas"

    ''' <summary>
    ''' Whether the finished document is sent when published; Print overwrites it on each run before
    ''' MostrarPDFGerado passes it to PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until MostrarPDFGerado publishes a document without error; a failed run leaves
    ''' the value from the previous run.
    ''' </summary>
    Private _pdf As Byte()

#End Region


    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P051c"
        ' The visible label comes from a service lookup keyed by the menu name and the button
        ' code, with the code also passed as the last argument.
        ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Ficha de informação (só notas do ano letivo) (com morada do enc. educação)"
        ' Wires the base button's click to the parameterless Print overload, which prints with
        ' sending enabled.
        SetActionToPrintClick(AddressOf Print)

    End Sub


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Saved first so the publish step, which runs later from the async callback, sees the
        ' caller's choice.
        _send = send

        Dim session = SessionHelper.GetFromSession()
        ' Users flagged E_GALMELIO leave without printing and without any log entry.
        If session.User.E_INOVAR Then Exit Sub

        ' The class comes from the report context in the session; Xpto reads it again before
        ' printing.
        _IDTurma = session.Report.FK_Turma
        ' Without defined period start/end dates the start date below has no value, so the run
        ' stops with a warning before the dialog opens.
        If Not session.AnoLectivoProfissional.IsInicioTermoPeriodosDefinido Then
            MyMsg.W("Não foi definido o início/termo dos períodos da turma.", "Impressões")
            Exit Sub
        End If
        ' The range runs from the first period's start to the last day of August of the year after
        ' AnoLectivoInteiro, so it covers the whole school year and the summer after it.
        DataInicio = session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        DataFim = New DateTime(session.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31).Date
        ' Kept for the new-calendar branch of ImprimeSinteses, which passes the year to GetDados.
        _anoLetivo = session.AnoLectivoProfissional.AnoLectivoInteiro
        'Pedir inicio e fim periodos
        Dim frm = New JEscolherDadosSinteses With {.mostraMoradaEE = False}
        ' Fills the dialog for the report's class and student; the last argument is the caption of
        ' an extra option.
        frm.PopulateForm(False, False, False, session.Report.FK_Turma, session.Report.FK_Aluno, "Incluir FCT")
        ' The dialog hands the user's choices to Xpto through this delegate; no printing happens
        ' until Xpto runs.
        frm.PodeImprimir = AddressOf Xpto
        frm.ShowDialog()

    End Sub

#Region "IAmReportButton"

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False so the dictionary has a key for each one; only
    ''' Turma is then switched on, because the report needs a single class.
    ''' </summary>
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(v) = False
            Next
            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Turmas) = False
            Return dic
        End Get
    End Property

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Limits the report to the ProfissionalConc teaching level.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.ProfissionalConc}
        End Get
    End Property

    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print()
        Print(True)
    End Sub

#End Region

#Region "Impressão"

    Private Sub Xpto(dto As InovarServices.Profissional.P051.DadosSinteses)
        ' Default period caption from the period number, e.g. Periodo 2 gives "2.º Periodo"; a
        ' non-null Momento replaces it with its own Designacao.
        Dim PeriodoAtualTXT As String = CStr(dto.Periodo) & ".º Periodo"
        ' A non-null _momento makes ImprimeSinteses use the new-calendar data path; Nothing
        ' selects the period-number path.
        _momento = dto.Momento
        Me._ListaA = dto.ListaAlunos

        If dto.Momento IsNot Nothing Then
            PeriodoAtualTXT = dto.Momento.Designacao
        End If

        Dim __session = SessionHelper.GetFromSession()

        Dim __app = ApplicationHelper.GetFromApplication()

        _IDTurma = __session.Report.FK_Turma
        _ValorFormulaParaMinutosTempoLectivo = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()
        ' The class name combines the session's class name, the course year name and the
        ' AnoCurricular123 setting.
        _NomeTurma = RelatoriosHelper.GetNomeTurma(_IDTurma, __session.Report.Nome_Turma, __session.ReportProfissional.NomeAnoDoProfissional, __app.Config_profissional.AnoCurricular123)
        _IDDaEscola = __app.Escola.ID
        _AnoLectivoPeriodoActivo = dto.Periodo
        _ConfigOrdemNAturalModulos = __app.Config_profissional.ConfigOrdemNAturalModulos
        _LogotiposRelatoriosDataTable = __app.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = __app.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = __session.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoPeriodoActivoTexto = PeriodoAtualTXT
        _LicenciadoNosRelatorios = __app.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = __app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = __app.Config_profissional.MostraLicencaNosRelatorios
        _MostraObservacoesDT = dto.MostraObsDT
        _MostraObservacoesDocente = dto.MostraObsDocente
        _MostraApenasModulosComNotas = dto.ApenasModulosComNotas
        _MostraAssinaturaEE = dto.MostraAssinaturaEE
        _ImpWord = dto.ImpWord
        _AnoCurricular123 = __app.Config_profissional.AnoCurricular123
        _MostraDificuldades = dto.MostraDificuldades
        _MostraEstrategias = dto.MostraEstrategias
        _MostraFCTPAP = dto.MostraFCTPAP
        _CodigoEscolaMISI = __app.Escola_Profissional.CodigoMISI
        _MostraAverbamento = dto.MostraAverbamento
        ' The caller's IP is kept for the data-protection log written in SaveRGPD.
        _IP = General.GetCallerIP(Me)

        '***CONTEXTO EMPRESARIAL
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(__app.Escola_Profissional.NIF) Then
            ' Schools whose NIF is in the business-context list get a different signature title;
            ' all others keep the default in _TituloDT.
            _TituloDT = "O(A) Orientador(a) Educativo(a),"
        End If

        ' Only these five options travel to the background task as its argument; all other choices
        ' reach it through the fields set above.
        Dim opcoesImpressao As New InovarServices.Profissional.P051.OpcoesImpressao()
        opcoesImpressao.MostraMoradaEE = dto.MostraMoradaEE
        opcoesImpressao.MostraAvalQualitativa = dto.MostraAvaliacaoQualit
        opcoesImpressao.MostraDominiosParametros = dto.MostraDominio
        opcoesImpressao.MostraNotaDominio = dto.MostraNotaDominio
        opcoesImpressao.MostraAvaliacaoGlobal = dto.MostraAvaliacaoGlobal

        ' Runs ImprimirMapa051 in the background with the options and calls MostrarPDFGerado when
        ' the task is marked finished.
        Me.StartAsyncTask(AddressOf ImprimirMapa051, opcoesImpressao, AddressOf MostrarPDFGerado, 300, "", Nothing)

    End Sub

    ''' <summary>
    ''' Holds the text of any exception from the background task, so MostrarPDFGerado can show it
    ''' instead of publishing.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Private Sub ImprimirMapa051(opcoesImpressao As InovarServices.Profissional.P051.OpcoesImpressao)

        ' Cleared on each run so an error from an earlier run does not block this one.
        _ErroBarraProgresso = ""

        Try

            ' The class's subject list is loaded once and reused by every student's data query.
            ListaDisc = ServicoTurma.DaListaDisciplinasTurma(_IDTurma, _ValorFormulaParaMinutosTempoLectivo, False)

            ' Duplicate enrolment IDs are removed so each guardian lookup is done once.
            Dim lista = Me._ListaA.Select(Function(x) x.IDMatricula).Distinct()
            Dim lstFKMatriculas = lista.ToList()

            ' Access to guardian address data is logged before any page is built; an empty student
            ' list skips the lookup.
            If lstFKMatriculas.Count > 0 Then SaveRGPD(ServicoMatricula.GetPKEncarregadoEducacao(lstFKMatriculas))

            ' Course and year stay 0 unless domains and parameters are shown, since only that
            ' option needs them.
            Dim curso As Integer = 0
            Dim ano As Integer = 0
            If opcoesImpressao.MostraDominiosParametros Then
                Dim dadosAnoCurricular = ProfisionalService.GetDadosAnosNomeEscolarTurma(_IDTurma, 0, True)
                curso = dadosAnoCurricular.IdCurso
                ano = dadosAnoCurricular.IdAno
            End If

            ' Each student adds one page to the same document; a student with no grade rows adds
            ' none.
            For Each item In Me._ListaA


                ImprimeSinteses(_IDTurma, _NomeTurma, item.FK_Aluno, item.IDMatricula, DataInicio, DataFim, True, False, opcoesImpressao.MostraAvalQualitativa,
                                    opcoesImpressao.MostraDominiosParametros, curso, ano, opcoesImpressao.MostraNotaDominio, opcoesImpressao.MostraAvaliacaoGlobal)

            Next


        Catch ex As Exception
            ' Any failure stops the loop; pages already added stay, but the stored text makes
            ' MostrarPDFGerado show the error instead of publishing.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on success and on failure so the completion callback always fires.
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Sub ImprimeSinteses(IDTurma As Integer, NomeTurma As String, IDAluno As Integer, IDMatricula As Integer, DataInicio As DateTime, DataFim As DateTime, Todos As Boolean, Mapa051b As Boolean, MostraAvalQualitativa As Boolean, mostraDominiosParametros As Boolean, idCurso As Integer, idAno As Integer, mostraNotaDominio As Boolean, mostraAvaliacaoGlobal As Boolean)
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        Dim Sinteses As DataTable
        Dim Parametros As DataTable
        Dim Observacoes As String = ""

        ' Chooses between the school-year organisation model (_momento set) and the
        ' numbered-period model.
        If _momento IsNot Nothing Then

            '***NOVO CALENDÁRIO
            Dim model = GetDados(IDTurma, _IDDaEscola, IDAluno, IDMatricula,
                                                                                      DataInicio, DataFim, _ConfigOrdemNAturalModulos, True,
                                                                                      ListaDisc, _ValorFormulaParaMinutosTempoLectivo,
                                                                                      _MostraApenasModulosComNotas,
                                                                                      _AnoCurricular123, _MostraObservacoesDocente,
                                                                                      _MostraFCTPAP,
                                                                                      _MostraEstrategias,
                                                                                      _MostraDificuldades,
                                                                                      _momento,
                                                                                      _anoLetivo,
                                                                                      _CodigoEscolaMISI,
                                                                                      mostraDominiosParametros,
                                                                                      idAno)
            Sinteses = model.Sinteses
            ' With no grade rows the student gets no page; the cursor is restored before the early
            ' exit.
            If Sinteses.Rows.Count = 0 Then Cursor = Gizmox.WebGUI.Forms.Cursors.Default : Exit Sub
            Parametros = model.Parametros
            Observacoes = model.Observacoes

        Else
            '***OLD CALENDÁRIO
            Dim model = (New InovarServices.Profissional.P051).GetDados(IDTurma, _IDDaEscola, IDAluno, IDMatricula, _AnoLectivoPeriodoActivo,
                                                                                      DataInicio, DataFim, _ConfigOrdemNAturalModulos, True,
                                                                                      ListaDisc, _ValorFormulaParaMinutosTempoLectivo,
                                                                                      _MostraApenasModulosComNotas,
                                                                                      _AnoCurricular123, _MostraObservacoesDocente,
                                                                                      _MostraFCTPAP,
                                                                                      _MostraEstrategias,
                                                                                      _MostraDificuldades,
                                                                                      _CodigoEscolaMISI,
                                                                                      mostraDominiosParametros,
                                                                                      idAno)
            Sinteses = model.Sinteses
            If Sinteses.Rows.Count = 0 Then Cursor = Gizmox.WebGUI.Forms.Cursors.Default : Exit Sub
            Parametros = model.Parametros
            Observacoes = model.Observacoes
        End If


        Dim NomeDiretorTurma As String = RelatoriosHelper.GetNomeDiretorTurma(IDTurma)
        Dim NomeDoCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Dim constr As New Relatorios.Profissional.P51.Construtor
        Dim config As New Relatorios.Profissional.P51.Configuracao

        constr.NomeCurso = NomeDoCurso
        constr.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
        '########Encarregado de Educação
        Dim encEdu As String = ""
        Dim moradaEE As String = ""
        Dim cpEE As String = ""
        Dim CEE As New InovarProfissionalDAL.DAL.Matricula(IDMatricula)
        ' The guardian is found through the enrolment's EncarregadoEducacao reference; the
        ' returned list is read by position.
        Dim lstEE = ServicoMatricula.DaDadosEncarregadoEducacao(CEE.EncarregadoEducacao)
        'Nome / Morada / Codigo Postal
        If lstEE.Count <> 0 Then
            encEdu = lstEE(1)
            moradaEE = lstEE(2)
            ' Postcode is built from positions 4, 5 and 6, e.g. "A", "B" and "C" give "A-B C".
            cpEE =
                String.Concat(lstEE(4), "-", lstEE(5), " ", lstEE(6))
        End If

        If _MostraAverbamento Then

            Dim model = New UtilsMatriculaService().Get_Sigla_TextoAverbamentoAluno(IDMatricula)
            ' Only the second item of the returned pair, the annotation text, goes on the page.
            constr.Averbamento = model.Item2

        End If

        constr.EncEducacao = encEdu
        constr.Morada = moradaEE
        constr.CodigoPostal = cpEE
        constr.TituloDT = _TituloDT
        constr.Turma = NomeTurma
        constr.AnoLetivoCorrente = _AnoLectivoTexto
        constr.Periodo = _AnoLectivoPeriodoActivoTexto
        constr.Observacoes = Observacoes
        constr.DiretorTurma = NomeDiretorTurma
        ' Model code printed on the page; it stays fixed whatever options are chosen.
        constr.NomeMod = "Mod. P051c"


        config.MostraAvalQualitativa = MostraAvalQualitativa
        config.MostraObservacoes = _MostraObservacoesDT
        config.MostraAssinaturaEE = _MostraAssinaturaEE
        config.MostraDificuldades = _MostraDificuldades
        config.MostraEstrategias = _MostraEstrategias
        config.MostraObservacoesDisciplina = _MostraObservacoesDocente
        ' The FCT/PAP section is kept off the layout even when the dialog option is on; that
        ' option only reaches the data query through _MostraFCTPAP.
        config.MostraFCTPAP = False
        config.MostraAverbamento = _MostraAverbamento
        ' This flag on, with the a, b and d variant flags off, selects the P051c layout of the
        ' shared P51 report.
        config.P51_ComCondicaoDestinatario = True

        config.P51a = False
        config.P51b = False
        config.P51d = False
        config.MostraDominio = mostraDominiosParametros
        config.MostraNotaDominio = mostraNotaDominio
        config.MostraAvaliacaoGlobal = mostraAvaliacaoGlobal

        Dim report As New Relatorios.Profissional.P51(constr, config)

        report.AddSource(Sinteses)
        report.AddSourceAvaliacaoQualitativaGlobal(Parametros)

        If config.MostraAvaliacaoGlobal Then


            ' The new calendar identifies the moment by its Id; the old one uses the period
            ' number.
            Dim momentoID = If(_momento IsNot Nothing, _momento.Id, _AnoLectivoPeriodoActivo)

            report.AddSourceToAvaliacaoGlobal(
                New InovarServices.Profissional.P051().GetAvaliacaoGlobal(IDMatricula, IDTurma, idAno, idCurso,
                                              False,
                                              momentoID))

        End If


        ' The page format must match the one passed to PublishWithFileName in MostrarPDFGerado, or
        ' the pages and the published file would disagree.
        AddPage(report, If(_ImpWord, DownloadContentType.WordWithHeaders, DownloadContentType.ITextPdf), False)
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub


    Private Sub MostrarPDFGerado()
        ' A non-blank error text means the task failed, so the message is shown and _pdf is left
        ' unchanged.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            ' The extension follows the same _ImpWord flag used for each page, and the short
            ' report name becomes the file name.
            _pdf = PublishWithFileName(_send,
                                       If(_ImpWord, DownloadContentType.WordWithHeaders, DownloadContentType.ITextPdf),
                                       If(_ImpWord, ".docx", ".pdf"), NomeReduzidoRelatorio, False)
        End If

    End Sub

#End Region

#Region "RGPD"

    ''' <summary>
    ''' Writes one data-protection log entry for printing the guardians' address and postcode,
    ''' covering every guardian in the list at once.
    ''' </summary>
    Private Sub SaveRGPD(LFKEE As List(Of Integer))
        If LFKEE.Count = 0 Then Exit Sub

        Dim lstCampos As New List(Of String)({"Morada EE", "Código Postal EE"})

        Dim lstEnt = InovarServices.RGPD_Helper.GetEntidadesEncEduProfissional(LFKEE)

        Dim lstLogs As New List(Of RGPD_Log)
        ' The printed name is the short and long report names joined with a hyphen and cut to 100
        ' characters.
        Dim nomeImpresso = Strings.Left(NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio, 100)
        lstLogs.Add(RGPD_Helper.BuildLog(_IP, nomeImpresso, lstEnt, lstCampos,
                                         RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))


        If lstLogs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(lstLogs)

    End Sub
#End Region

#Region "Propriedades e Rotinas"
    ''' <summary>
    ''' The services and fields below are filled by Print and Xpto on the UI side and read by the
    ''' background task, so they must be set before StartAsyncTask runs.
    ''' </summary>
    Private ServicoImpressoes As New DAL.ImpressoesService
    Private ServicoCurso As New DAL.CursoService
    Private ServicoTurma As New DAL.TurmaService
    Private ServicoProfessor As New DAL.ProfessorService
    Private ServicoMatricula As New DAL.MatriculaService
    Private ListaDisc As New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
    Private DataInicio As DateTime
    Private DataFim As DateTime
    Private _IDTurma As Integer = 0
    Private _ValorFormulaParaMinutosTempoLectivo As Double = 0
    Private _NomeTurma As String = ""
    Private _IDDaEscola As Integer = 0
    Private _AnoLectivoPeriodoActivo As Integer = 0
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _AnoLectivoPeriodoActivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _MostraObservacoesDT As Boolean = True
    Private _MostraObservacoesDocente As Boolean = True
    Private _MostraApenasModulosComNotas As Boolean = True
    Private _MostraAssinaturaEE As Boolean = False
    Private _ImpWord As Boolean = False
    ''' <summary>
    ''' Default signature title; Xpto replaces it for schools in the business-context list.
    ''' </summary>
    Private _TituloDT As String = "O(A) Diretor(a) de Turma,"
    Private _AnoCurricular123 As Boolean = False
    Private _MostraDificuldades As Boolean = True
    Private _MostraEstrategias As Boolean = True
    Private _MostraFCTPAP As Boolean = False
    Private _IP As String = ""
    Private _anoLetivo As Integer

    ''' <summary>
    ''' Nothing when the old numbered-period calendar applies; set from the dialog in Xpto.
    ''' </summary>
    Private _momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo
    ''' <summary>
    ''' Students chosen in the dialog; ImprimirMapa051 prints one page per entry.
    ''' </summary>
    Private _ListaA As List(Of DALDTOs.DTOListaAlunosDirectorTurma) = New List(Of DALDTOs.DTOListaAlunosDirectorTurma)
    Private _CodigoEscolaMISI As String = ""
    Private _MostraAverbamento As Boolean = False

#End Region

End Class
