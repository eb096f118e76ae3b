' Builds a grades-only evaluation sheet report for one or more classes and exposes it as a report
' button. A click publishes a click message, checks that a class is selected and opens a pre-print
' options dialog. The dialog's choices come back into Imprime, which packs them with the session's
' class keys into a MyData object and hands it to JoinPages on an ASyncTask, with PrintIt as the
' follow-up that publishes the accumulated pages. For each class, subjects are taken sixteen at a
' time, a DataTable is fetched from period-based or semester-based services depending on whether a
' Momento was chosen, and an EB202 report page is filled and appended with AddPage. The fields
' _Tipo, _Extensao and _send carry the chosen format and send flag through to PrintIt, while
' MyData carries the current class, its levels and the statistics lists between calls.
Imports Telerik.Reporting
Imports System.Collections.Generic
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports Relatorios.Alunos

Public Class EB202
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' Returns the bytes stored by PrintIt, so it stays Nothing until a print has been published.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _pdf() As Byte


    ''' <summary>
    ''' Passed to PublishWithFileName in PrintIt; it starts as True, so a plain button click uses
    ''' True, while Print(send) overwrites it first.
    ''' </summary>
    Private _send As Boolean = True

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Built from ToString and the button text through the certification helper; PrintIt
            ' also uses it as the file name and ImprimeMapa202 as the report title.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get

            Return {NivelEnsino.CEF, NivelEnsino.Pre_Escolar, NivelEnsino.Primeiro_CEB, NivelEnsino.Segundo_CEB, NivelEnsino.Terceiro_CEB,
                    NivelEnsino.Ensino_Secundario, NivelEnsino.PCA, NivelEnsino.Profissional, NivelEnsino.Modalidade_Recorrente_ES, NivelEnsino.EFA_Escolar, NivelEnsino.EFA_Profissional}
        End Get

    End Property

    ''' <summary>
    ''' Stores the flag before running the normal click flow, so PrintIt sees it after the dialog
    ''' and the asynchronous task have completed.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value gets a False entry first so the dictionary has a key
            ' for each; only the single class and the class collection are then marked as needed.
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(item) = False
            Next
            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Turmas) = True
            Return dic
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB202")
        Me.ButtonToolTip = "Pauta de avaliação (apenas avaliações)"
        ' The Action has no parameters, so it binds to the private parameterless Print rather than
        ' Print(send).
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    ''' <summary>
    ''' Per-run state handed to the asynchronous worker; JoinPages overwrites PK_Turma for each
    ''' class, and DaDTNiveis fills lNeg, lPos, lPercNeg and lPercPos just before ImprimeMapa202
    ''' reads them.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Property Estatistica As Boolean
        Public Property Trancado As Boolean
        Public Property Periodo As Integer
        Public Property ComAverbamento As Boolean
        Public Property MostraFaltasPautas As Boolean = True
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Property niveisTurma As List(Of NivelEnsino)
        Public Property lNeg As List(Of String)
        Public Property lPos As List(Of String)
        Public Property lPercNeg As List(Of String)
        Public Property lPercPos As List(Of String)
        Public Property FormatoNome As InovarServices.FormatoNomeAluno
        Public Property comNotasInternas As Boolean
        Public Property Momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo
        Public Sub New(pEstatistica As Boolean, pTrancado As Boolean, pksTurma As List(Of Integer), pkTurma As Integer, pPeriodo As Integer,
                       pFormatoNome As InovarServices.FormatoNomeAluno, pComAverbamento As Boolean, comFaltas As Boolean, notasInternas As Boolean, pMomento As InovarDal.IdentOrmModel.OrganizacaoPeriodo)
            MyBase.New()
            Me.comNotasInternas = notasInternas
            Me.Estatistica = pEstatistica
            Me.Trancado = pTrancado
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = pPeriodo
            Me.FormatoNome = pFormatoNome
            Me.ComAverbamento = pComAverbamento
            Me.MostraFaltasPautas = comFaltas
            Me.Momento = pMomento
        End Sub
    End Class

    Private Sub Print()

        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim qInfo = SessionHelper.GetFromSession()

        ' Stops when the session holds neither a single class key nor any entry in the class
        ' collection.
        If qInfo.Report.FK_Turma = 0 AndAlso qInfo.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If


        ' Schools that use semesters in the current school year get the Momentos option instead of
        ' Periodo; only ComAverbamento is given an argument, True.
        Dim lOpcoesImprimir As New List(Of Tuple(Of PrePrint.Opcao, Object()))(
            New Tuple(Of PrePrint.Opcao, Object())() {
            If(EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(qInfo.AnoLectivo.Inteiro),
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Momentos, {}),
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Periodo, {})),
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Estatistica, {}),
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Trancado, {}),
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, {}),
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.FormatoNomeAluno, {}),
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComAverbamento, {True})
                })

        ' The grades option is added to the dialog only when the school's NIF equals this value.
        If ApplicationHelper.GetFromApplication().Escola.NIF = "500828628" Then
            lOpcoesImprimir.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.OpcaoDeNotas, {}))

        End If

        ' Imprime is the callback that receives the user's choices as a PrePrintDTO.
        PrePrint.Open(AddressOf Imprime, lOpcoesImprimir.ToArray())
    End Sub
    Private _Tipo As InovarMais.Core.Shared.DownloadContentType
    Private _Extensao As String

    ''' <summary>
    ''' Never changed in this file, so every page is built with False as the shading flag.
    ''' </summary>
    Private _ComSombreado As Boolean = False

    Private Sub Imprime(ByVal param As PrePrintDTO)

        ' Kept in fields because PrintIt takes no parameters and runs after the worker finishes.
        _Tipo = param.Formato
        _Extensao = param.Extensao

        Dim qInfo = SessionHelper.GetFromSession()


        ' The keys of Turmas become the list of classes to print; FK_Turma is used only when that
        ' list is empty.
        Dim data As New MyData(
            param.Estatistica,
            param.Trancado,
            qInfo.Report.Turmas.Keys.ToList(),
            qInfo.Report.FK_Turma,
            param.Periodo,
            param.FormatoNomeAluno,
            param.ComAverbamentos,
            param.MostraFaltasPautas,
            param.ImprimirNotasInternas,
            param.Momento)

        data.PrePrintConfis = param

        Dim tR As New ASyncTask(300, "", Nothing)
        ' JoinPages receives data as its Object argument; PrintIt, passed as the following
        ' callback, publishes whatever pages AddPage has accumulated.
        tR.Run(AddressOf JoinPages, data, AddressOf PrintIt)
    End Sub

    Private Sub JoinPages(param As Object)
        Dim dto As MyData = DirectCast(param, MyData)
        ' With several classes, PK_Turma is overwritten on each pass so every downstream call
        ' reads the current class, and pages from all classes accumulate in the same report.
        If dto.PKs_Turma.Count > 0 Then
            For Each vp In dto.PKs_Turma
                dto.PK_Turma = vp
                Me.ImprimeMapa202(dto)
            Next
        Else
            ImprimeMapa202(dto)
        End If

    End Sub

    Private Sub PrintIt()
        _pdf = Me.PublishWithFileName(_send, _Tipo, _Extensao, NomeReduzidoRelatorio, False)
    End Sub

    Private Sub ImprimeMapa202(dto As MyData)

        Dim tService As New TurmaServiceNovoLayout
        Dim _stackDisciplinas = tService.DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack()
        ' Keeps only the levels whose flag is True for this class; the data-source and statistics
        ' branches all depend on this list.
        dto.niveisTurma = (From vp In tService.VerificaAnoTurmaPelaTurma(dto.PK_Turma)
                           Where vp.Value
                           Select vp.Key).ToList()

        ' Abbreviations are cleaned here because they become the column headers of each page.
        For Each disc In _stackDisciplinas
            disc.Abreviatura = UtilService.RemoveEspacosDisciplina(disc.Abreviatura)
        Next

        ' The / operator divides as Double, so a partial group still gets a page: 35 subjects give
        ' 2.1875, Ceiling gives 3, so Pop(16) is called three times. With no subjects the loop
        ' does not run and no page is produced.
        Dim modDisciplina As Double = _stackDisciplinas.Count / 16
        For i = 1 To Math.Ceiling(modDisciplina)
            Me.ImprimeMapa202(_stackDisciplinas.Pop(16), dto)
        Next


    End Sub

    ''' <summary>
    ''' Chooses the period-based data service by class level; the pre-school, first-cycle and PCA
    ''' test runs before the secondary test, so it takes precedence.
    ''' </summary>
    Private Function GetDataSourcePeriodos(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), dto As MyData) As DataTable
        ' Period dates come from the helper and are passed to each service in place of a Momento.
        Dim pInfo = Impressao.Helper.GetDatasSemestresOuPeriodos(dto.PK_Turma, dto.Periodo, dto.DaListaDatasPeriodos(dto.PK_Turma), dto.MyApp.Config.TotalAulasFaltasPorPeriodo)

        If dto.niveisTurma.Contains(NivelEnsino.Pre_Escolar, NivelEnsino.Primeiro_CEB, NivelEnsino.PCA) Then
            Dim NewDisciplinas As New List(Of InovarServices.DALDTOs.DTODisciplina)

            For Each vp In lDisciplinas
                ' EB013 takes DTODisciplina, so each subject is rebuilt with empty strings and
                ' zeros for the fields DTODisciplinasTurma does not supply.
                NewDisciplinas.Add(New InovarServices.DALDTOs.DTODisciplina(vp.PK_Disciplina, vp.Disciplina, vp.Abreviatura, "", vp.FK_GrupoOpcaoDisciplinar, vp.FK_OfertaCurricular, 0,
                                                                vp.Turno, "", vp.IDTipo, 0, ""))
            Next
            Dim dtAux As DataTable = New Impressao.EB013().Listar(dto.PK_Turma, dto.Periodo, pInfo.DataInicio, pInfo.DataTermo, pInfo.DataMaxSituacaoEF, NewDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, dto.FormatoNome, dto.ComAverbamento, True)
            ' Renames EB013's columns to the names the report and ImprimeMapa202 read, such as
            ' LegendaNotas and Alineas, then commits the schema change.
            dtAux.Columns("NumOrdem").ColumnName = "Num_Matricula"
            dtAux.Columns("LegendaNota").ColumnName = "LegendaNotas"
            dtAux.Columns("LegendaAlinea").ColumnName = "Alineas"
            dtAux.AcceptChanges()
            Return dtAux
        ElseIf dto.niveisTurma.Contains(NivelEnsino.Ensino_Secundario) Then
            Return (New InovarServices.EnsinoSecundario.ImpressoesService()).ImprimirMapa003(dto.PK_Turma, dto.Periodo, pInfo.DataInicio, pInfo.DataTermo, pInfo.DataMaxSituacaoEF,
                                                           lDisciplinas.ToList(), dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro,
                                                           dto.MyApp.Config.OrdenarPautaAlfabeticamente, False, dto.FormatoNome, dto.Trancado, dto.ComAverbamento)
        Else

            ' Every other level goes through EB031, which also receives the Azores flag and the
            ' internal-grades choice.
            Return New Impressao.EB031().Listar(dto.PK_Turma, dto.Periodo, pInfo.DataInicioPeriodo, pInfo.DataInicio, pInfo.DataTermo, pInfo.DataMaxSituacaoEF, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso,
                                                dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, dto.Trancado, dto.MyApp.Escola.Acores, False, dto.FormatoNome, dto.ComAverbamento,
                                                dto.comNotasInternas)

        End If


    End Function

    ''' <summary>
    ''' Semester counterpart of GetDataSourcePeriodos: the same three level branches, but each
    ''' service takes the Momento instead of period dates.
    ''' </summary>
    Private Function GetDataSourceSemestres(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), dto As MyData) As DataTable

        If dto.niveisTurma.Contains(NivelEnsino.Pre_Escolar, NivelEnsino.Primeiro_CEB, NivelEnsino.PCA) Then
            Dim NewDisciplinas As New List(Of InovarServices.DALDTOs.DTODisciplina)
            For Each vp In lDisciplinas
                NewDisciplinas.Add(New InovarServices.DALDTOs.DTODisciplina(vp.PK_Disciplina, vp.Disciplina, vp.Abreviatura, "", vp.FK_GrupoOpcaoDisciplinar, vp.FK_OfertaCurricular, 0,
                                                                vp.Turno, "", vp.IDTipo, 0, ""))
            Next
            Dim dtAux As DataTable = InovarServices.Semestres.Relatorios.EB013.Listar(dto.PK_Turma, dto.Momento, NewDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, dto.FormatoNome, dto.ComAverbamento, True, False)
            ' Same renames as in the period branch, so both sources expose identical column names
            ' to the page builder.
            dtAux.Columns("NumOrdem").ColumnName = "Num_Matricula"
            dtAux.Columns("LegendaNota").ColumnName = "LegendaNotas"
            dtAux.Columns("LegendaAlinea").ColumnName = "Alineas"
            dtAux.AcceptChanges()
            Return dtAux
        ElseIf dto.niveisTurma.Contains(NivelEnsino.Ensino_Secundario) Then
            Return InovarServices.Semestres.Relatorios.S03.Listar(dto.PK_Turma, lDisciplinas.ToList(), dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, False, dto.FormatoNome, dto.Trancado, dto.ComAverbamento, False, dto.Momento)
        Else

            Return InovarServices.Semestres.Relatorios.EB031.Listar(dto.PK_Turma, dto.Momento, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, dto.Trancado, dto.MyApp.Escola.Acores, False, dto.FormatoNome, dto.ComAverbamento, dto.comNotasInternas, False)

        End If
    End Function


    ''' <summary>
    ''' Builds one page for a group of at most sixteen subjects, named Disc1 to DiscN in header
    ''' order.
    ''' </summary>
    Private Sub ImprimeMapa202(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), dto As MyData)

        Dim nomeperiodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto.Momento, dto.Periodo)

        Dim datasource As DataTable
        ' Momento is Nothing unless the semester option was chosen, so Nothing selects the
        ' period-based services.
        If dto.Momento Is Nothing Then
            datasource = GetDataSourcePeriodos(lDisciplinas, dto)
        Else
            datasource = GetDataSourceSemestres(lDisciplinas, dto)
        End If

        ' A group with no student rows adds no page, and the statistics for it are never computed.
        If datasource.Rows.Count = 0 Then
            Return
        End If

        Dim srvTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim srvEscola As New InovarServices.GLOBAL_.EscolaService
        Dim tServiceNL As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim srvUtil As New InovarServices.GLOBAL_.UtilService
        ' Both legends are read from the first row only, falling back to an empty string when the
        ' column is missing.
        Dim legendaNotas = MyCode.MetodosExtensao.TryGetValue(Of String)(datasource.Rows(0), "LegendaNotas", "")
        Dim legendaAlinea = MyCode.MetodosExtensao.TryGetValue(Of String)(datasource.Rows(0), "Alineas", "")
        Dim _footerData As DTOReport.FooterDataPautaFrequencia = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
        Dim _obs = tServiceNL.GetObservacoesTurma(dto.PK_Turma, dto.Periodo, dto.Momento)

        Dim relatorio As New Relatorios.Alunos.EB202(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto,
                                                 srvTurma.DaNomeAnoTurma(dto.PK_Turma),
                                                 srvEscola.DaNomeEscolaPelaTurma(dto.PK_Turma),
                                                 nomeperiodo,
                                                 srvTurma.DaDesignacaoTurma(dto.PK_Turma),
                                                 legendaNotas,
                                                 _footerData.TituloSecretario,
                                                 _footerData.Secretario,
                                                 _footerData.DT,
                                                 _footerData.TituloDocente,
                                                 _footerData.NomeOrgaoGestao,
                                                 _footerData.OrgaoGestao, dto.Estatistica, Me._ComSombreado,
                                                 _footerData.EscondeData, _footerData.EscondeDiretor, _footerData.EscondeDT, _footerData.EscondeSecretario, If(dto.Trancado, "--", ""), legendaAlinea, _obs, _footerData.MostraLogoFSE)

        Dim _dicHeader, _dicSubRow As Dictionary(Of String, Object)

        _dicHeader = New Dictionary(Of String, Object)()
        _dicSubRow = New Dictionary(Of String, Object)()
        For i = 1 To lDisciplinas.Count
            ' Header keys follow the subject's position, for example the third subject's
            ' abbreviation goes under "Disc3doCabecalho".
            _dicHeader("Disc" & "{0}".FormatWith(i) & "doCabecalho") = lDisciplinas.ElementAtOrDefault(i - 1).Abreviatura
        Next

        If dto.Estatistica Then
            'Se quiser estatísticas dos níveis é adicionado um subreport
            Dim dtNiveis As DataTable = DaDTNiveis(datasource, lDisciplinas.Count, dto)
            ' DaDTNiveis must run before the loop below because it is what fills the four lists on
            ' dto.
            relatorio.AddSubNivelSource(dtNiveis)

            For i = 1 To lDisciplinas.Count
                ' Each list holds one entry per subject in the same order as lDisciplinas, hence
                ' the i - 1 index.
                _dicSubRow("TN_Disc" & i) = dto.lNeg(i - 1)
                _dicSubRow("TP_Disc" & i) = dto.lPos(i - 1)
                _dicSubRow("PN_Disc" & i) = dto.lPercNeg(i - 1)
                _dicSubRow("PP_Disc" & i) = dto.lPercPos(i - 1)
            Next

        End If

        Dim _nota = New Relatorios.Alunos.EB031.Formula.Nota()
        Dim _perc = New Relatorios.Alunos.EB031.Formula.Percentagem()

        ' The dictionaries are copied into the formula objects, which then become the table header
        ' and the statistics sub-row.
        srvUtil.SetValuesOfDictionaryTo(Of Relatorios.Alunos.EB031.Formula.Nota)(_dicHeader, _nota)
        srvUtil.SetValuesOfDictionaryTo(Of Relatorios.Alunos.EB031.Formula.Percentagem)(_dicSubRow, _perc)

        relatorio.AddSource(datasource)
        relatorio.AddSubRow(_perc)
        relatorio.SetCabecalhoDaTabela(_nota)
        relatorio.SetToReport()

        ' Appends the finished page to the output that PrintIt later publishes; the Excel footer
        ' choice comes from the dialog settings.
        AddPage(relatorio, _Tipo, dto.PrePrintConfis.ExcelComRodape)


    End Sub

    ''' <summary>
    ''' Returns a distribution table with a label column, one column per subject and a Negativas
    ''' flag where 1 marks rows counted as negative, and fills dto's counts and percentages per
    ''' subject.
    ''' </summary>
    Private Function DaDTNiveis(dt As DataTable, numDisciplinas As Integer, ByRef dto As MyData) As DataTable

        dto.lNeg = New List(Of String)
        dto.lPos = New List(Of String)
        dto.lPercNeg = New List(Of String)
        dto.lPercPos = New List(Of String)

        Dim _dt As New DataTable
        Dim ehPreEscolar = dto.niveisTurma.Contains(NivelEnsino.Pre_Escolar, NivelEnsino.Primeiro_CEB, NivelEnsino.PCA)
        Dim ehEnsinoSecundario = dto.niveisTurma.Contains(NivelEnsino.Ensino_Secundario)

        _dt.Columns.Add("Niveis", GetType(String))
        For i = 1 To numDisciplinas

            _dt.Columns.Add("Disc" & i, GetType(String))
        Next
        _dt.Columns.Add("Negativas", GetType(String))
        _dt.AcceptChanges()

        ' Grade columns in the source table are this prefix plus the subject's position, such as
        ' CF1 and CF2.
        Dim colNota As String = "CF"

        If ehPreEscolar Then
            Dim tService As New CurriculosService
            ' The qualitative grade list is looked up for the first of the class's levels only.
            Dim nivel = CInt(dto.niveisTurma.FirstOrDefault())
            Dim lNotasAvQ = tService.DaListaNotasAvaliacaoQualitativa(dto.MyApp.Escola.ID, nivel, True, False)

            ' Inactive grades and the values I, S, B and MB are left out before EB013_funcoes adds
            ' the rows for each remaining value.
            Dim lNotasAvQTmp = lNotasAvQ.Where(Function(x) x.Activo AndAlso x.Valor <> "I" AndAlso x.Valor <> "S" AndAlso x.Valor <> "B" AndAlso x.Valor <> "MB").ToList()
            _dt.Columns.Add("Mencao", GetType(String))
            _dt.AcceptChanges()
            Impressao.EB013_funcoes.DaDTNiveis(_dt, dt, numDisciplinas, dto.MyApp.Config.MostrarCFNaPauta, False, lNotasAvQTmp)
        ElseIf ehEnsinoSecundario Then
            ' One row per configured interval, counting for each subject the numeric CF values
            ' that fall within it; non-numeric grades are not counted here.
            Dim configs = InovarServices.IntervalosNotasEstatisticaService.GetConfigGraficosSecundario(AppItem.EnsinoSecundario)
            For Each c In configs
                Dim _lrow As New List(Of String)
                _lrow.Add("Entre " & c.Inicio & " e " & c.Fim)
                For i = 1 To numDisciplinas
                    Dim count = 0
                    For Each row As DataRow In dt.Rows
                        Dim cf = row.[Try](Of String)("CF" & i, "")
                        If IsNumeric(cf) AndAlso CInt(cf).Between(c.Inicio, c.Fim) Then
                            count += 1
                        End If
                    Next
                    _lrow.Add(CStr(count))
                Next

                ' An interval ending below 10 is flagged negative: 0 to 9 gives "1", 10 to 13
                ' gives "0".
                _lrow.Add(If(c.Fim < 10, "1", "0"))


                _dt.Rows.Add(_lrow.ToArray())

            Next
        Else
            ' One row per level 1 to 5, with levels 1 and 2 flagged as negative.
            For n = 1 To 5
                Dim _lrow As New List(Of String)
                _lrow.Add("Níveis iguais a " & n)
                For i = 1 To numDisciplinas

                    ' The filter compares the column to a quoted value, for example "CF2 = '3'";
                    ' the Integer count is converted to text as it is added to the list.
                    _lrow.Add(dt.Select(colNota & i & " = '" & n & "'").Length)

                Next

                If n = 1 OrElse n = 2 Then
                    _lrow.Add("1")
                Else
                    _lrow.Add("0")
                End If

                _dt.Rows.Add(_lrow.ToArray())

            Next


        End If

        Dim lTipoAvaliacoes As New List(Of DTOTipoAvaliacao)
        Dim _dic As New Dictionary(Of String, DTOTipoAvaliacao)()
        If ehEnsinoSecundario Then

            ' Secondary qualitative values are keyed by Valor, so a later entry with the same
            ' Valor replaces an earlier one.
            lTipoAvaliacoes = (New InovarServices.EnsinoSecundario.CurriculosService).DaListaNotasQualitativasAvaliacao(dto.MyApp.Escola.ID, CInt(NivelEnsino.Ensino_Secundario), False)
            For Each x In lTipoAvaliacoes
                _dic(x.Valor) = x
            Next

        End If

        For i = 1 To numDisciplinas

            Dim numDisc As Integer = i
            Dim colDisc As String = "Disc" & i
            Dim perc_Pos As Integer = 0
            Dim perc_Neg As Integer = 0

            Dim countNegativas = 0
            Dim countPositivas = 0

            ' Secondary grades are counted straight from the source rows: numbers above 9 are
            ' positive, so 10 counts positive and 9 negative; text values are looked up in the
            ' dictionary, and values not found there are skipped.
            If ehEnsinoSecundario Then

                Dim countTotal As Integer = 0
                For Each dr As DataRow In dt.Rows

                    Dim valor As String = dr.[Try](Of String)(colNota & numDisc, "")
                    If IsNumeric(valor) Then
                        countTotal += 1
                        If CInt(valor) > 9 Then
                            countPositivas += 1
                        Else
                            countNegativas += 1
                        End If
                        Continue For
                    End If


                    If _dic.ContainsKey(valor) Then
                        Dim tipoAval = _dic(valor)
                        If tipoAval Is Nothing Then
                            Continue For
                        Else
                            countTotal += 1
                            If tipoAval.NotaPositiva Then
                                countPositivas += 1
                            Else
                                countNegativas += 1
                            End If

                        End If


                    End If


                Next


            Else

                ' Other levels sum the per-level rows built above, using the Negativas flag to
                ' split negatives from positives.
                countNegativas = (From x In _dt.Select("Negativas = 1") Select CInt(x(colDisc))).Sum()
                countPositivas = (From x In _dt.Select("Negativas = 0") Select CInt(x(colDisc))).Sum()

                If Not ehPreEscolar Then
                    ' Non-numeric grades in the source table are added according to the Positiva
                    ' column for that subject, because the per-level rows only counted numeric
                    ' values.
                    countNegativas += Aggregate tR In dt.Select("Positiva" & i & " = 0") Into Count(Not IsNumeric(tR(colNota & numDisc)))
                    countPositivas += Aggregate tR In dt.Select("Positiva" & i & " = 1") Into Count(Not IsNumeric(tR(colNota & numDisc)))


                End If

            End If


            ' The Integer counts are converted to text as they are added to the String lists.
            dto.lNeg.Add(countNegativas)
            dto.lPos.Add(countPositivas)

            ' Percentages use banker's rounding, for example 1 negative and 7 positive give 12.5
            ' and 87.5, rounded to 12% and 88%; when there are no counted grades both stay at 0%.
            Dim vp As Integer = countNegativas + countPositivas

            If vp > 0 Then
                perc_Neg = Math.Round(((countNegativas / vp) * 100), 0, MidpointRounding.ToEven)
                perc_Pos = Math.Round(((countPositivas / vp) * 100), 0, MidpointRounding.ToEven)
            End If

            dto.lPercNeg.Add(perc_Neg & "%")
            dto.lPercPos.Add(perc_Pos & "%")
        Next

        _dt.AcceptChanges()
        Return _dt
    End Function

End Class
