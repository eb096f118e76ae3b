' Prints a final-assessment sheet that lists each student's CAP, CPE and CF grades for every
' discipline of one or more classes. A click publishes a ClicouNumaImpressao message and checks
' that a class is selected. It then opens a pre-print dialog for period and format. Imprime stores
' the chosen format in fields and hands a MyData object to an ASyncTask running JoinPages.
' JoinPages builds pages class by class. Each class's disciplines are split into groups of ten,
' and each group becomes one AN10 page added through AddPage. PrintIt finally publishes the pages,
' using the stored format and the _send flag, and keeps the result in _pdf.
Imports InovarDal
Imports InovarServices
Imports InovarServices.Angola
Imports InovarServices.Cursos
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports Relatorios.Alunos
Imports InovarMais.Core.Extensions

Public Class AO_06
    Inherits ButtonTelerik
    Implements IAmReportButton


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Passed to every AN10 page; it stays False unless the write-only ComSombreado property sets
    ''' it.
    ''' </summary>
    Private _ComSombreado As Boolean

    ''' <summary>
    ''' Set by Imprime from the dialog choice, then read by ImprimeMapa for AddPage and by PrintIt
    ''' for Publish.
    ''' </summary>
    Private _Tipo As Inovarmais.Core.Shared.DownloadContentType
    Private _Extensao As String

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only secondary education is declared for this report.
            Return {NivelEnsino.ENSINO_SECUNDARIO}
        End Get
    End Property

    Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim list As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                list.Item(v) = False
            Next
            ' Both the single class and the multi-class selection are requested, since JoinPages
            ' handles either one.
            list.Item(ReportDataNeeded.Turma) = True
            list.Item(ReportDataNeeded.Turmas) = True
            Return list
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO06")
        ButtonToolTip = "Pauta de avaliação final (CAP, CPE, CF), sem faltas"
        SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Public WriteOnly Property ComSombreado As Boolean
        Set(value As Boolean)
            _ComSombreado = value
        End Set
    End Property

    Private Sub Print()
        Bus.Publish(Of Msg.ClicouNumaImpressao)(New Msg.ClicouNumaImpressao(SessionId))
        Dim sh = SessionHelper.GetFromSession()
            ' A print needs either one class in FK_Turma or at least one entry in Turmas; with
            ' neither, it warns and stops before the dialog.
            If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Exit Sub
            End If
        ' The dialog asks for the period and for PDF, DOC or Excel output, then calls Imprime with
        ' the choices.
        PrePrint.Open(AddressOf Imprime, Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}), Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))
    End Sub

    Private Sub Imprime(param As PrePrintDTO)
        _Tipo = param.Formato
        _Extensao = param.Extensao
        Dim sh = SessionHelper.GetFromSession()
        ' Both the selected class keys and the single class go into MyData, and JoinPages decides
        ' which to use.
        Dim k = New MyData(sh.Report.Turmas.Keys.ToList(), sh.Report.FK_Turma, param.Periodo)
        ' k reaches JoinPages as an Object, which is why JoinPages casts it back. PrintIt is
        ' passed as the second delegate, to publish the collected pages.
        Call New ASyncTask(300, "", Nothing).Run(AddressOf JoinPages, k, AddressOf PrintIt)
    End Sub

    Private Sub JoinPages(param As Object)
        Dim dto = CType(param, MyData)

        ' A non-empty class list wins over the single FK_Turma. The same dto is reused, with
        ' PK_Turma overwritten for each class.
        If dto.PKs_Turma.Count > 0 Then
            For Each pk_Turma In dto.PKs_Turma
                dto.PK_Turma = pk_Turma
                ImprimeMapa031(dto)
            Next
        Else
            ImprimeMapa031(dto)
        End If
    End Sub

    Private Sub PrintIt()
        _pdf = Me.Publish(_send, _Tipo, _Extensao, "", False)
    End Sub

    Private Sub ImprimeMapa031(dto As MyData)
        Dim disciplinasDaTurma = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack()
        'limpar espacos das siglas
        For Each ddt In disciplinasDaTurma
            ' Spaces are removed from the abbreviations because they become column headers.
            ddt.Abreviatura = UtilService.RemoveEspacosDisciplina(ddt.Abreviatura)
        Next
        ' Each page holds up to ten disciplines: 23 disciplines give Ceiling(2.3) = 3 batches
        ' taken with Pop(10), and zero disciplines give no page.
        Dim total = Math.Ceiling(disciplinasDaTurma.Count / 10)
        For i = 1 To total
            Dim q = disciplinasDaTurma.Pop(10)
            ImprimeMapa(q, dto)
        Next
    End Sub

    Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
        Dim lAlunos = New PautaAvaliacao().Listar(dto.PK_Turma, dto.Periodo)
        ' A class with no students for the period adds no page.
        If lAlunos.Count = 0 Then Exit Sub
        Dim e = New InovarServices.GLOBAL_.EscolaService()
        Dim t = New TurmaService()
        ' The observations list is indexed from zero, so period 1 reads item 0 and period 3 reads
        ' item 2.
        Dim observacoes = New TurmaServiceNovoLayout().DaListaObservacoesTurma(dto.PK_Turma)(dto.Periodo - 1)

        Dim footerData As DTOReport.FooterDataPautaFrequencia = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
        Dim mapa = New AN10(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, t.DaNomeAnoTurma(dto.PK_Turma),
                            e.DaNomeEscolaPelaTurma(dto.PK_Turma), dto.Periodo.ToStringPeriodo(False),
                            t.DaDesignacaoTurma(dto.PK_Turma), "",
                            footerData.TituloSecretario, footerData.Secretario, footerData.DT, footerData.TituloDocente,
                            footerData.NomeOrgaoGestao, footerData.OrgaoGestao,
                            _ComSombreado, footerData.EscondeData, footerData.EscondeDiretor, footerData.EscondeDT, footerData.EscondeSecretario, "", "", observacoes, "PAUTA DE AVALIAÇÃO")
        Dim dddd = New Dictionary(Of String, Object)
        Dim total = lDisciplinas.Count
        For r = 1 To total
            ' Header keys run Disc1doCabecalho up to DiscN for the N disciplines in this batch.
            ' They line up with the CPE, CF and CAP keys built below.
            dddd.Item(("Disc{0}doCabecalho").FormatWith(r)) = lDisciplinas(r - 1).Abreviatura
        Next
        Dim u = New InovarServices.GLOBAL_.UtilService()
        Dim cabecalho = New AN10.Formula.Nota()
        u.SetValuesOfDictionaryTo(dddd, cabecalho)
        Dim rows As New List(Of AN10.Formula.Nota)
        For Each aluno In lAlunos
            Dim nota = New AN10.Formula.Nota()
            nota.Num_Matricula = aluno.Processo
            nota.Nome = aluno.Nome
            Dim dictCPE As New Dictionary(Of String, Object)
            Dim dictCAP As New Dictionary(Of String, Object)
            Dim dictCF As New Dictionary(Of String, Object)
            For r = 1 To total
                Dim ayu = lDisciplinas(r - 1)
                ' For column r, the student's grade for that discipline is found by DisciplinaId
                ' and cast to AvaliacaoDisciplina. It then fills CPE{r}, and the next two lines
                ' fill CF{r} and CAP{r}.
                dictCPE.Item(("CPE{0}").FormatWith(r)) = CType(aluno.Notas.Find(Function(x) x.DisciplinaId = ayu.PK_Disciplina), InovarServices.Angola.Avaliacao.AvaliacaoDisciplina).CPE
                dictCF.Item(("CF{0}").FormatWith(r)) = CType(aluno.Notas.Find(Function(x) x.DisciplinaId = ayu.PK_Disciplina), InovarServices.Angola.Avaliacao.AvaliacaoDisciplina).CF
                dictCAP.Item(("CAP{0}").FormatWith(r)) = CType(aluno.Notas.Find(Function(x) x.DisciplinaId = ayu.PK_Disciplina), InovarServices.Angola.Avaliacao.AvaliacaoDisciplina).CAP
            Next
            u.SetValuesOfDictionaryTo(dictCPE, nota)
            u.SetValuesOfDictionaryTo(dictCF, nota)
            u.SetValuesOfDictionaryTo(dictCAP, nota)
            ' The calculated annotation is only produced for period 3.
            If dto.Periodo = 3 Then
                Dim serv = New CalculoDeAverbamentosAngola()
                nota.Averbamentos = serv.GetAverbamento(aluno.MatriculaId, dto.PK_Turma, dto.Periodo, AverbAngola.Desconhecido)
            End If
            ' Status ids 2, 3, 4 and 7 replace any calculated annotation with a status label and
            ' the date of the status change. Other ids keep the period-3 text or nothing.
            If aluno.SituacaoId = 2 Then
                nota.Averbamentos = "Anulou Matricula (" + aluno.DataSituacao + ")"
            End If
            If aluno.SituacaoId = 3 Then
                nota.Averbamentos = "Transferido (" + aluno.DataSituacao + ")"
            End If
            If aluno.SituacaoId = 4 Then
                nota.Averbamentos = "Excluido por Faltas (" + aluno.DataSituacao + ")"
            End If
            If aluno.SituacaoId = 7 Then
                nota.Averbamentos = "Mudou de Turma (" + aluno.DataSituacao + ")"
            End If
            rows.Add(nota)
        Next
        mapa.AddRows(rows)
        mapa.SetCabecalhoDaTabela(cabecalho)
        mapa.SetToReport()
        ' Each finished page is added in the format chosen in the dialog and collected until
        ' PrintIt publishes them all.
        AddPage(mapa, _Tipo, False)
    End Sub

    ''' <summary>
    ''' Carries the chosen period, the selected class keys and the class being printed. It inherits
    ''' from DTOReport the session and footer data that ImprimeMapa reads.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Property Periodo As Integer
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer)
            PKs_Turma = pksTurma
            PK_Turma = pkTurma
            Me.Periodo = periodo
        End Sub
    End Class

End Class
