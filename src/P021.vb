' Builds the "Comunicação de Faltas" report for vocational-course students, addressed to each
' student's guardian, as PDF or Word. A click runs Print, which opens a date dialog limited to the
' school year; the dialog calls back ImprimeMapa021. ImprimeMapa021 stores the chosen options in
' fields and hands off to ImprimeSoUm or ImprimeTodos. Those methods call GerarMapa_P021 once per
' enrollment to add a page, log guardian-data access through SaveRGPD, and publish a single file
' whose bytes land in _pdf. Print_EmailComunicacoes runs the same chain without the dialog and
' returns those bytes as a stream.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Dates
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarServices
Imports InovarServices.AtividadesNaoLetivas
Imports MembershipRolesProfiles.RGPD
Imports Telerik.Reporting

Public Class P021
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' The caption comes from EscolaService, looked up by menu name with "P021" as the code.
    ''' VeioMenuRelatorios later decides whether a single print goes through the batch path, and it
    ''' is passed negated to the dialog's PopulateForm.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String, VeioMenuRelatorios As Boolean)
        Me.NomeOriginalBotao = "P021"
        Me.ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        Me.ButtonToolTip = "Comunicação de Faltas"
        Me._VeioMenuRelatorios = VeioMenuRelatorios

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' This interface entry sets the send flag that every later publish receives, then opens the
    ''' same dialog a click would.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send

        Print()
    End Sub

#Region "Constantes"

#End Region

#Region "Variaveis Globais"

    ''' <summary>
    ''' This is the first argument to PublishWithFileName. It keeps whatever the last caller set, so
    ''' after Print_EmailComunicacoes it stays False until Print(Boolean) sets it again.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by the most recent publish and is exposed through PDF.
    ''' </summary>
    Private _pdf As Byte()
    Private sMatric As New DAL.MatriculaService
    Private ServicoTurma As New DAL.TurmaService

#End Region

#Region "Propriedades IAmReportButton"

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts at False so the dictionary has an entry for each
            ' member; only Aluno is then switched on.
            Dim dRetorno As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each needeed As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dRetorno(needeed) = False
            Next

            dRetorno(ReportDataNeeded.Aluno) = True
            dRetorno(ReportDataNeeded.Turma) = False

            Return dRetorno
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.EB_Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

#End Region

#Region "Printing"

    Private Sub Print()
        ' Esta janela  pede os dados para imprimir e manda imprimir
        Dim anoLec As SessionHelperAnoLectivoProfissional = SessionHelper.GetFromSession().AnoLectivoProfissional
        ' With AnoLectivoInteiro N, the dialog accepts 1 September of N through 31 August of N+1.
        ' Because "&" binds looser than "+", "_anoLectivo + 1" is added before it is concatenated.
        _anoLectivo = anoLec.AnoLectivoInteiro

        Dim form As New JEscolherDadosP021() With _
            {
                .Data_Minima = Utils.CDateMinha("01-09-" & _anoLectivo),
                .Data_Maxima = Utils.CDateMinha("31-08-" & _anoLectivo + 1),
                .validaIntervaloDatas = True,
                .PodeImprimir = AddressOf ImprimeMapa021
            }

        form.PopulateForm(Date.Now.Date, Not _VeioMenuRelatorios)
        form.ShowDialog()
    End Sub


    Private _anoLectivo As Integer


    Public Function Print_EmailComunicacoes(IDTurma As Integer, NomeTurma As String, IDMatricula As Integer, IDAluno As Integer, DataDe As Date, DataAte As Date, IncluirFaltasRecuperadas As Boolean, GerarWord As Boolean, _
                                            IncluirDiscApoio As Boolean, SeparaPorModulos As Boolean, ColunasFaltaFJ As Boolean) _
                                                                                        As System.IO.Stream
        Dim ssrHelper = SessionHelper.GetFromSession().Report
        ssrHelper.FK_Turma = IDTurma
        ssrHelper.Nome_Turma = NomeTurma
        ssrHelper.FK_Matricula = IDMatricula
        ssrHelper.FK_Aluno = IDAluno

        _send = False
        _pdf = Nothing

        ImprimeMapa021(DataDe, DataAte, IncluirFaltasRecuperadas, False, GerarWord, IncluirDiscApoio, SeparaPorModulos, False, ColunasFaltaFJ)

        ' Wraps the bytes from this run's publish. If the code exits before it publishes, the
        ' function returns Nothing.
        If _pdf Is Nothing Then
            Return Nothing
        End If
        Return New IO.MemoryStream(_pdf)
    End Function

    ''' <summary>
    ''' These fields keep the options of the last ImprimeMapa021 call. ImprimeSoUm, ImprimeTodos and
    ''' GerarMapa_P021 read them, so ImprimeMapa021 must set them before those methods run.
    ''' </summary>
    Private DataInicio As Date = Date.MinValue
    Private DataFim As Date = Date.MinValue
    Private GerarDocWord As Boolean = False
    Private _IncluirFaltasRecup As Boolean = False
    Private _IncluirDiscApoio As Boolean = False
    Private _SeparaPorModulos As Boolean = False
    Private _NumeracaoANQ As Boolean = True
    Private _IncluirActividades As Boolean = False
    Private _SumariosPorHoraInicioFim As Boolean = False
    Private _ColunaFaltasFJ As Boolean = False
    Private _VeioMenuRelatorios As Boolean = False

    ''' <summary>
    ''' Numbering order and summaries-by-start/end-time come from the application config, not from
    ''' the caller. The other options come from the dialog or from Print_EmailComunicacoes.
    ''' </summary>
    Private Sub ImprimeMapa021(ByVal DataDe As Date, ByVal DataAte As Date, IncluirFaltasRecuperadas As Boolean, TodosAlunos As Boolean _
                               , GerarWord As Boolean, IncluirDisciplinasApoio As Boolean, SeparaPorModulos As Boolean, IncluirActividades As Boolean, ColunaFaltasFJ As Boolean)

        ' Gera Impresso  hora
        Dim app_hp As ApplicationHelper = ApplicationHelper.GetFromApplication()

        DataInicio = DataDe
        DataFim = DataAte
        GerarDocWord = GerarWord
        _IncluirFaltasRecup = IncluirFaltasRecuperadas
        _IncluirDiscApoio = IncluirDisciplinasApoio
        _SeparaPorModulos = SeparaPorModulos
        _NumeracaoANQ = app_hp.Config_profissional.ConfigOrdemNAturalModulos

        _IncluirActividades = IncluirActividades

        _SumariosPorHoraInicioFim = app_hp.Config_profissional.SumariosPorHoraInicioFim
        _ColunaFaltasFJ = ColunaFaltasFJ

        If (TodosAlunos) Then

            'Vamos buscar os alunos
            Dim sref = SessionHelper.GetFromSession.Report
            Dim LTA = ServicoTurma.DaListaAlunosTurma(sref.FK_Turma)
            ' Keys are enrollment ids and values are student ids. Dictionary.Add throws if the
            ' class list repeats an enrollment id.
            Dim dict As New Dictionary(Of Integer, Integer)

            For Each row In LTA
                dict.Add(row.IDMatricula, row.FK_Aluno)

            Next

            ''preencher
            ImprimeTodos(dict)
            Exit Sub
        End If

        ImprimeSoUm()
    End Sub

    ''' <summary>
    ''' When the button came from the reports menu, it works on the session's Matriculas dictionary
    ''' in place. A single placeholder entry with key 0 is replaced by the current enrollment, so
    ''' {0→x} becomes {FK_Matricula→FK_Aluno}. A single entry with any other key is left untouched.
    ''' With zero or several entries the current pair is added or overwritten, for example {5→9,
    ''' 7→3} gains FK_Matricula→FK_Aluno. The dictionary is then printed as a batch.
    ''' </summary>
    Private Sub ImprimeSoUm()
        Dim sref = SessionHelper.GetFromSession().Report
        If _VeioMenuRelatorios Then

            Dim dc = sref.Matriculas

            If dc.Count = 1 Then
                If dc.ContainsKey(0) Then
                    dc.Clear()
                    dc(sref.FK_Matricula) = sref.FK_Aluno
                End If

            Else
                dc(sref.FK_Matricula) = sref.FK_Aluno
            End If

            ImprimeTodos(dc)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        Dim IDT = sref.FK_Turma
        Dim NT = sref.Nome_Turma
        Dim AnoLectivo As Integer = _anoLectivo
        Dim IDM = sref.FK_Matricula
        Dim IDA = sref.FK_Aluno

        ' A student id of 0 means none was picked. The method restores the cursor and leaves
        ' without publishing, so _pdf keeps its previous value.
        If IDA = 0 Then
            MyMsg.W("Não selecionou o aluno para imprimir.", "Impressões")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        GerarMapa_P021(IDT, NT, IDM, IDA, AnoLectivo, DataInicio, DataFim, _IncluirFaltasRecup, GerarDocWord, _IncluirDiscApoio, _SeparaPorModulos, _NumeracaoANQ, _IncluirActividades, _SumariosPorHoraInicioFim)

        'GRAVAR_RGPD
        Dim LIDs As List(Of Integer) = sMatric.GetPKEncarregadoEducacao(New List(Of Integer) From {IDM})
        SaveRGPD(LIDs)

        ' The format chosen here must match the content type GerarMapa_P021 used in AddPage, since
        ' both follow GerarDocWord.
        If GerarDocWord Then
            Me._pdf = Me.PublishWithFileName(Me._send, DownloadContentType.Word, ".docx", "Comunicacao_Encarregados_Educacao", False)

        Else
            Me._pdf = Me.PublishWithFileName(Me._send, DownloadContentType.PDF, ".pdf", "Comunicacao_Encarregados_Educacao", False)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Logs guardian-data access for the whole batch once, then adds one page per enrollment and
    ''' publishes them together as a single file. With an empty dictionary no page is added, yet the
    ''' publish still runs.
    ''' </summary>
    Private Sub ImprimeTodos(Dict As Dictionary(Of Integer, Integer))
        Me.Cursor = Cursors.WaitCursor

        Dim sh = SessionHelper.GetFromSession
        Dim IDT = sh.Report.FK_Turma
        Dim NT = sh.Report.Nome_Turma
        Dim AnoLectivo As Integer = _anoLectivo
        Dim list As List(Of Integer) = Dict.Keys.ToList

        Dim LIDs As List(Of Integer) = sMatric.GetPKEncarregadoEducacao(list)
        SaveRGPD(LIDs)

        For Each IDM In Dict.Keys
            Dim IDA = Dict(IDM)
            GerarMapa_P021(IDT, NT, IDM, IDA, AnoLectivo, DataInicio, DataFim, _IncluirFaltasRecup, GerarDocWord, _IncluirDiscApoio, _SeparaPorModulos, _NumeracaoANQ, _IncluirActividades, _SumariosPorHoraInicioFim)

        Next

        If GerarDocWord Then
            Me._pdf = Me.PublishWithFileName(Me._send, DownloadContentType.Word, ".docx", "Comunicacao_Encarregados_Educacao", False)

        Else
            Me._pdf = Me.PublishWithFileName(Me._send, DownloadContentType.PDF, ".pdf", "Comunicacao_Encarregados_Educacao", False)
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Gathers absence rows, the guardian's name and address, the class director and school
    ''' settings, and builds one P21 report from them. It adds that report as a page of the pending
    ''' document; it does not publish, which is left to its callers.
    ''' </summary>
    Private Sub GerarMapa_P021(ByVal IDTurma As Integer, ByVal NomeTurma As String, ByVal IDMatricula As Integer,
                               ByVal IDAluno As Integer, ByVal AnoLectivo As Integer, ByVal DataDe As Date, ByVal DataAte As Date, IncluirFaltasRecup As Boolean, GerarWord As Boolean _
                               , IncluirDiscApoio As Boolean, SeparaPorModulos As Boolean, NumeracaoANQ As Boolean, IncluirActividades As Boolean, SumariosPorHoraInicioFim As Boolean)

        Dim td As New DataTable

        ' Faltas do Aluno 
        Dim imprimir As New ImpressoesService
        ' Dados do Aluno 
        Dim Alu As New Entidade()
        ' Outras 
        Dim app_hp As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim titulo = "Diretor(a) Turma:"
        Dim mtr As New MatriculaService

        Dim tserv As New TurmaService
        Dim Curserv As New CursoService
        ' Carrega Aluno
        Alu.LoadAluno(IDAluno)
        ' Encarregado de educação 
        ' Lista de faltas 
        td = imprimir.ImprimirComunicadoFaltasAluno(Alu.PK_Alunos, _
                                                    IDMatricula, _
                                                    DataDe, _
                                                    DataAte, _
                                                    IncluirFaltasRecup,
                                                    IncluirDiscApoio,
                                                    SeparaPorModulos,
                                                    NumeracaoANQ,
                                                    app_hp.Config_profissional.ConfigTotalFaltasPorAnoLectivo,
                                                    SumariosPorHoraInicioFim,
                                                    app_hp.Config_profissional.ConfigTipoMXPortaria235)

        If IncluirActividades Then
            'ACTIVIDades NÃO LETIVAS
            Dim actvNL As New InovarServices.AtividadesNaoLetivas.AtividadesNaoLetivas
            ' Absences in non-teaching activities are appended to the same table.
            Dim ls = actvNL.GetAtividadesDoAlunoComFaltas(Alu.PK_Alunos,
                                                          AnoLectivo,
                                                          AppItem.OfertaFormativa,
                                                          IDTurma,
                                                          IDMatricula,
                                                          DataDe,
                                                          DataAte)


            For Each item In ls
                Dim resp = String.Join(" ; ", (From x In item.lFaltas Select $"{x.Data.To_ddmmyyyy_ZeroPadded}[{x.Tipo}]"))
                ' Values are added by position, so their order must follow the table's column
                ' order. The total is the sum of the four counts, for example 2+1+3+0 gives 6. The
                ' day list joins each date and type, as "date[type]", separated by " ; ". The two
                ' zeros fill the next two columns.
                td.Rows.Add(item.nomeAtividade, item.numFD + item.numFI + item.numFJ + item.numFM, item.numFI, resp, 0, 0, item.numFJ)
            Next
        End If

        ' Schools whose NIF appears in that list get a different signer title on the letter.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(app_hp.Escola_Profissional.NIF) Then
            titulo = "Orientador(a) Educativo(a):"
        End If

        Dim tel = ""
        If app_hp.Escola_Profissional.Telefone <> "" Then
            tel = "Tel.: " & app_hp.Escola_Profissional.Telefone
        End If

        If app_hp.Escola_Profissional.Fax <> "" Then
            tel &= " Fax: " & app_hp.Escola_Profissional.Fax
        End If

        If app_hp.Escola_Profissional.Email <> "" Then
            tel &= " E-mail: " & app_hp.Escola_Profissional.Email
        End If

        Dim EE = ""
        Dim Morada = ""
        Dim Local = ""
        Dim Cod_postal = ""

        Dim Matric As New Matricula(IDMatricula)

        Dim dadose = mtr.DaDadosEncarregadoEducacao(Matric.EncarregadoEducacao)

        ' Guardian data is read by position only when the list is non-empty; it expects at least
        ' seven entries. Newlines in the address become spaces, and the postal code is built as
        ' item4-item5 item6. With an empty list these fields stay empty strings.
        If (dadose.Count <> 0) Then

            EE = dadose(1)
            Morada = Replace(dadose(2), vbNewLine, " ")
            Cod_postal = dadose(4) & "-" & dadose(5) & " " & dadose(6)

        End If

        Dim nomeDT = ""
        Dim dia = ""
        Dim hora = ""

        ' If several directors are returned, the last one's name and office-hour details are used;
        ' with none they stay empty.
        Dim DirTur = tserv.DaDadosDirectorTurma(IDTurma)
        For Each item In DirTur
            nomeDT = item.NomeReduzido
            dia = item.DiaAtendimentoTexto
            hora = item.HoraAtendimento

        Next

        ' Recovered absences take precedence, so SeparaPorModulos only matters when
        ' IncluirFaltasRecup is False.
        Dim Tipo_Rel As Relatorios.Profissional.P21.TipoRelatorio = Nothing

        If IncluirFaltasRecup Then
            Tipo_Rel = Relatorios.Profissional.P21.TipoRelatorio.Com_Faltas_Recuperadas

        Else
            If SeparaPorModulos Then
                Tipo_Rel = Relatorios.Profissional.P21.TipoRelatorio.Separa_Por_Modulos
            Else
                Tipo_Rel = Relatorios.Profissional.P21.TipoRelatorio.Com_Faltas
            End If

        End If

        ' The legal reference printed on the letter depends on the school's Madeira flag.
        Dim mencao = "da Lei n.º 51/2012, de 5 de setembro"
        If app_hp.Escola.Madeira Then
            mencao = "do Decreto Legislativo Regional n.º 21/2013/M, de 25 de junho"
        End If

        ' ToShortDateString follows the current culture, so the period text changes with the
        ' server's regional settings.
        Dim param As New Relatorios.Profissional.P21.Construtor With {
                .AnoInicioFim = tserv.DaAnoInicioFimCurso(IDTurma),
                .CodigoPostal = Cod_postal,
                .Concelho = app_hp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir,
                .DataDiretorTurma = Utils.ConstroiDataExtenso(Date.Now.Date, True),
                .DataXaY = String.Concat("de ", DataDe.ToShortDateString(), " até ", DataAte.ToShortDateString()) & "",
                .DiaSemana = dia,
                .DiretorTurma = nomeDT,
                .EncEducacao = EE,
                .HoraAtendimento = hora,
                .Localidade = Local,
                .Morada = Morada,
                .NomeAluno = Alu.Nome,
                .NomeCurso = Curserv.DaNomeCursoPelaTurma(IDTurma),
                .NomeMod = "Mod. P021",
                .NumProcesso = Alu.Processo.ToString(),
                .TituloDT = titulo,
                .Turma = (SessionHelper.GetFromSession().ReportProfissional.NomeAnoDoProfissional & " " & NomeTurma) & "",
                .ComFaltasJustificadas = _ColunaFaltasFJ _
                , .Mencao = mencao
               }

        Dim Rel As New Relatorios.Profissional.P21(param, Tipo_Rel)

        Dim Dados As New List(Of Relatorios.Profissional.P21.Formula.Dados)

        Dim TableDataSource1 As New Relatorios.Profissional.P21.Formula()

        ' Each table row, whether service-produced or activity, becomes one report item. MaxFaltas
        ' is filled from the FaltasRecuperaFI column. FaltasRecuperadas is filled only for the
        ' recovered-absences layout and otherwise keeps its default.
        For Each row As DataRow In td.Rows
            Dim l As New Relatorios.Profissional.P21.Formula.Dados

            l.DiasFaltas = row.Try("DiasFaltas")
            l.Disciplina = row.Try("Disciplina")
            l.FaltasInjustificadas = row.Try("FaltasInjustificadas")
            l.FaltasJustificadas = row.Try("FaltasJustificadas")
            l.MaxFaltas = row.Try("FaltasRecuperaFI")

            If Tipo_Rel = Relatorios.Profissional.P21.TipoRelatorio.Com_Faltas_Recuperadas Then
                l.FaltasRecuperadas = row.Try("FaltasRecuperaTotal")

            End If

            l.TotalFaltas = row.Try("TotalFaltas")

            Dados.Add(l)

        Next

        TableDataSource1.ListaDados = Dados
        Rel.AddSource(TableDataSource1)

        ' The page type follows the same flag the caller uses to pick the published format, so
        ' pages and file agree.
        If GerarWord Then
            Me.AddPage(Rel, DownloadContentType.Word, False)
        Else
            Me.AddPage(Rel, DownloadContentType.PDF, False)
        End If

    End Sub

    ''' <summary>
    ''' Writes a single RGPD log entry that covers every guardian in the list. It records the report
    ''' name, the three guardian fields shown, the caller's IP and the current user. An empty list
    ''' writes nothing.
    ''' </summary>
    Private Sub SaveRGPD(LFKEE As List(Of Integer))
        Dim rgpdLogs As New List(Of RGPD_Log)

        If (LFKEE.Count = 0) Then
            Exit Sub
        End If

        ' The report identifier combines the button caption with the tooltip text, joined by a
        ' hyphen.
        Dim REL_NUM = $"{NomeReduzidoRelatorio}-{NomeExtensoRelatorio}"
        Dim campos As List(Of String) = ({"Nome EE",
                                          "Morada EE",
                                          "Código Postal EE"}).ToList

        Dim lENCEDU = InovarServices.RGPD_Helper.GetEntidadesEncEduProfissional(LFKEE)


        rgpdLogs.Add(RGPD_Helper.BuildLog(InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me),
                                          REL_NUM,
                                          lENCEDU,
                                          campos,
                                          RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If (rgpdLogs.Any) Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(rgpdLogs)
        End If

    End Sub

#End Region

End Class
