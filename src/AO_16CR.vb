' Builds the final assessment sheet for one or more classes, behind a report button. A click first
' checks that the session has a class selected. It then opens a pre-print dialog for the term and
' the output format, and hands the page building to an asynchronous task. The work step walks the
' selected classes, reusing one MyData whose PK_Turma is switched for each class. Each class that
' has students adds one page. The completion step publishes the pages in the format stored by the
' dialog callback, so _Tipo and _Extensao must be set before the task starts.
Imports Relatorios.Alunos.AN16
Imports Relatorios.Alunos.AN16.Formula
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports InovarServices.Angola
Imports InovarDal

Public Class AO_16CR
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Controls whether the published result is sent. Print(send) overrides it for one run, and
    ''' PrintIt sets it back to True after publishing.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Parameters carried from the dialog callback into the asynchronous work step. PK_Turma is
    ''' overwritten for each entry of PKs_Turma, so after JoinPages it holds the last class
    ''' processed.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Property Periodo As Int32
        Property PKs_Turma As List(Of Int32)
        Property PK_Turma As Int32
        Property anoLetivo As Int32
        ''' <summary>
        ''' Read in ImprimeMapa: when False, absence counts cover all three terms instead of only
        ''' the chosen term.
        ''' </summary>
        Property totalFaltas As Boolean

        Public Sub New(pksTurma As List(Of Int32), pkTurma As Int32, periodo As Int32, anoLetivo As Int32,
                       totalFaltas As Boolean)
            Me.totalFaltas = totalFaltas
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.anoLetivo = anoLetivo
        End Sub
    End Class

#Region " Ui Designer "

    ''' <summary>
    ''' Filled by PrintIt with the result of Publish; stays Nothing until a run has finished.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Output format and extension from the pre-print dialog. Imprime writes them, AddPage in
    ''' ImprimeMapa reads _Tipo for every page, and PrintIt reads both when publishing.
    ''' </summary>
    Dim _Tipo As InovarMais.Core.Shared.DownloadContentType
    Dim _Extensao As String

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Short name derived from the button text through the certification helper; it is also
            ' passed to the report as its name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.EnsinoBasico}
        End Get
    End Property

    ''' <summary>
    ''' Lets a caller suppress sending for a single run; PrintIt consumes the flag and resets it.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded member gets a key set to False first, so lookups never miss.
            ' Then only the single class and the class list are marked as needed.
            Dim dic = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each k As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(k) = False
            Next
            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Turmas) = True
            Return dic
        End Get
    End Property

#End Region

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO16CR")
        Me.ButtonToolTip = "Pauta de avaliação final (CAP, CPE\CE, CF, CR), sem faltas"

        ' A click runs the private parameterless Print, not the Print(send) overload.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim h As SessionHelper = SessionHelper.GetFromSession()
        ' Either a single class or a non-empty class list is enough to continue; only when both
        ' are missing does the user get a warning and nothing opens.
        If h.Report.FK_Turma = 0 AndAlso h.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' The dialog asks for the term and the file format, and passes the answers to Imprime.
        PrePrint.Open(AddressOf Imprime, {Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}),
                                          Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})})
    End Sub

    Private Sub Imprime(param As PrePrintDTO)
        _Tipo = param.Formato
        _Extensao = param.Extensao

        Dim mySession = SessionHelper.GetFromSession()
        ' Takes the class selection, school year and absence setting from the session and
        ' application before the task starts, so the work step reads only this object for them.
        Dim data As MyData = New MyData(mySession.Report.Turmas.Keys.ToList, mySession.Report.FK_Turma, param.Periodo,
                                        mySession.AnoLectivo.Inteiro,
                                        ApplicationHelper.GetFromApplication().Config.TotalAulasFaltasPorPeriodo)


        Dim task As New ASyncTask(300, "", Nothing)
        ' JoinPages receives data as its argument; the pages it adds through ImprimeMapa are the
        ' ones PrintIt later publishes.
        task.Run(AddressOf JoinPages, data, AddressOf PrintIt)
    End Sub

    Private Sub JoinPages(param As Object)
        Dim d As MyData = CType(param, MyData)

        ' The class list takes priority. The single FK_Turma is used only when the list is empty,
        ' giving one page per class that has students.
        If d.PKs_Turma.Count > 0 Then
            For Each pkTurma As Int32 In d.PKs_Turma
                d.PK_Turma = pkTurma
                ImprimeMapa031(d)
            Next
        Else
            ImprimeMapa031(d)
        End If
    End Sub

    Private Sub PrintIt()
        ' Publishes everything added by AddPage in this run, then restores the default so the next
        ' click sends again.
        _pdf = Publish(_send, _Tipo, _Extensao, "", False)
        _send = True
    End Sub

    Private Sub ImprimeMapa031(dto As MyData)
        Dim disciplinasTurma As Stack(Of DTODisciplinasTurma) = (New TurmaServiceNovoLayout).DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack()

        For Each disc In disciplinasTurma
            ' Abbreviations are cleaned here because ImprimeMapa uses them directly as column
            ' headers.
            disc.Abreviatura = InovarServices.EnsinoBasico.UtilService.RemoveEspacosDisciplina(disc.Abreviatura)
        Next
        ImprimeMapa(disciplinasTurma, dto)
    End Sub


    ''' <summary>
    ''' Returns the students of the class keyed by FK_Aluno, each with its assessment data for the
    ''' given year, added in the order the pauta configuration asks for.
    ''' </summary>
    Private Function GetStudentsViewModel(idTurma As Int32, ano As Int32, periodo As Integer) As Dictionary(Of Integer, AlunoAvaliar)
        Dim alunos = (New InovarServices.EnsinoBasico.TurmaService).DaListaAlunosTurma(idTurma)

        Dim conf As New DALENSINOBASICO.Configuracao(1)
        ' Alphabetical order wins over process number; class order number is the fallback when
        ' neither option is set.
        If conf.OrdenarPautasAlfabeticamente Then
            alunos = alunos.OrderBy(Function(x) x.NomeAluno).ToList()
        ElseIf conf.NumeroNaPautaProcesso Then
            alunos = alunos.OrderBy(Function(x) x.NumeroProcesso).ToList()
        Else
            alunos = alunos.OrderBy(Function(x) x.NumeroOrdemTurma).ToList()
        End If

        Dim lviewModels = New Dictionary(Of Integer, AlunoAvaliar)
        For Each aluno In alunos
            ' Insertion follows the sorted list, and ImprimeMapa iterates this dictionary to lay
            ' out its rows.
            lviewModels(aluno.FK_Aluno) = (New AvaliacaoPorAluno()).GetAluno(aluno.FK_Aluno, ano, idTurma)
        Next
        Return lviewModels
    End Function

    Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
        Dim lvModels = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)
        ' A class with no students adds no page at all, so the published document can have fewer
        ' pages than selected classes.
        If lvModels.Count = 0 Then Return

        Dim escolaService As New GLOBAL_.EscolaService
        Dim turmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim turmaServiceNovoLayout As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim calcService As New CalculoDeAverbamentosAngola

        ' The observations list is indexed from zero, so term 1 reads item 0 and term 3 reads item
        ' 2.
        Dim observacoes As String = turmaServiceNovoLayout.DaListaObservacoesTurma(dto.PK_Turma).Item(dto.Periodo - 1)
        Dim footer = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

        Dim dic As New Dictionary(Of String, Object)
        ' Header keys run Disc1doCabecalho, Disc2doCabecalho, and so on. The same index x builds
        ' the per-student keys below, so column x of every row matches the subject in header x.
        For x = 1 To lDisciplinas.Count
            dic("Disc{0}doCabecalho".FormatWith(x)) = lDisciplinas(x - 1).Abreviatura
        Next

        Dim utilService As New GLOBAL_.UtilService
        Dim fnota As New Formula.Nota
        utilService.SetValuesOfDictionaryTo(dic, fnota)

        Dim fnotas As New List(Of Formula.Nota)

        Dim lOutrosAvb As New List(Of String)
        ' Looks up process numbers and names for all students at once instead of one query per
        ' row.
        Dim pcainotas = InovarServices.EnsinoBasico.UtilService.HashProcessosENomesAlunos(lvModels.Keys)

        For Each item In lvModels
            Dim fnota1 As New Formula.Nota

            ' A student missing from that lookup gets number 0 and an empty name rather than
            ' failing.
            Dim tupleno_nome = InovarMais.Core.Extensions.Collections.Dictionaries.Try(pcainotas, item.Key, Tuple.Create(0, ""))
            fnota1.Num_Matricula = tupleno_nome.Item1
            fnota1.Nome = tupleno_nome.Item2

            Dim Dic_CPP As New Dictionary(Of String, Object)
            Dim Dic_MAC As New Dictionary(Of String, Object)
            Dim Dic_FI As New Dictionary(Of String, Object)
            Dim Dic_FT As New Dictionary(Of String, Object)
            Dim Dic_CT As New Dictionary(Of String, Object)
            Dim Dic_CAP As New Dictionary(Of String, Object)
            Dim Dic_CPE As New Dictionary(Of String, Object)
            Dim Dic_CF As New Dictionary(Of String, Object)
            Dim Dic_CR As New Dictionary(Of String, Object)

            For x = 1 To lDisciplinas.Count
                Dim discTurma As DTODisciplinasTurma = lDisciplinas(x - 1)
                ' When the student has no record for this subject, every column stays at its
                ' default: empty text for CT, CAP, CPE, CF and CR, and 0 for CPP, MAC and the
                ' absences.
                Dim disc As DisciplinaAvaliar = item.Value.Disciplinas.Find(Function(y) y.DisciplinaId = discTurma.PK_Disciplina)

                Dim ct As String = ""

                Dim cap As String = ""
                Dim cpe As String = ""
                Dim cf As String = ""
                Dim CR As String = ""
                Dim cpp As Double = 0
                Dim mac As Double = 0
                Dim FT As Integer = 0
                Dim FI As Integer = 0
                If disc IsNot Nothing Then
                    Select Case dto.Periodo
                        Case 1

                            ' Marks are rounded to two places with halves going away from zero;
                            ' for example 7.125 becomes 7.13.
                            cpp = Math.Round(Utils.CDouble(disc.CPP1), 2, MidpointRounding.AwayFromZero)
                            mac = Math.Round(Utils.CDouble(disc.MAC1), 2, MidpointRounding.AwayFromZero)
                            ct = disc.CT1

                            ' CT can hold non-numeric text, which is kept as it is; only numeric
                            ' values are rounded.
                            If IsNumeric(disc.CT1) Then
                                ct = Math.Round(CDbl(disc.CT1), 2, MidpointRounding.AwayFromZero)
                            End If

                            FT = disc.FJ1 + disc.FI1
                            FI = disc.FI1

                        Case 2

                            cpp = Math.Round(Utils.CDouble(disc.CPP2), 2, MidpointRounding.AwayFromZero)
                            mac = Math.Round(Utils.CDouble(disc.MAC2), 2, MidpointRounding.AwayFromZero)
                            ct = disc.CT2

                            If IsNumeric(disc.CT2) Then
                                ct = Math.Round(CDbl(disc.CT2), 2, MidpointRounding.AwayFromZero)
                            End If

                            FT = disc.FJ2 + disc.FI2
                            FI = disc.FI2

                        Case 3

                            cpp = Math.Round(Utils.CDouble(disc.CPP3), 2, MidpointRounding.AwayFromZero)
                            mac = Math.Round(Utils.CDouble(disc.MAC3), 2, MidpointRounding.AwayFromZero)
                            ct = disc.CT3

                            If IsNumeric(disc.CT3) Then
                                ' In the third term CT is rounded to a whole number instead, so
                                ' 12.5 becomes 13.
                                ct = Math.Round(CDbl(disc.CT3), 0, MidpointRounding.AwayFromZero)
                            End If

                            cap = Math.Round(Utils.CDouble(disc.CAP3), 2, MidpointRounding.AwayFromZero)
                            cpe = Math.Round(Utils.CDouble(disc.CPE3), 2, MidpointRounding.AwayFromZero)
                            cf = disc.CF3
                            ' When CT3 is not numeric, its text replaces CF, so the final mark
                            ' shows the same non-numeric value as CT.
                            If Not IsNumeric(disc.CT3) Then
                                cf = disc.CT3
                            End If
                            CR = Math.Round(Utils.CDouble(disc.CR3), 2, MidpointRounding.AwayFromZero)
                            FT = disc.FJ3 + disc.FI3
                            FI = disc.FI3

                    End Select


                    If Not dto.totalFaltas Then
                        ' Overrides the term values with yearly totals. For example, FJ 2, 0, 1
                        ' and FI 1, 3, 0 give FT = 7 and FI = 4.
                        FT = disc.FJ1 + disc.FJ2 + disc.FJ3 + disc.FI1 + disc.FI2 + disc.FI3
                        FI = disc.FI1 + disc.FI2 + disc.FI3
                    End If


                End If

                Dic_FI("FI{0}".FormatWith(x)) = FI.ToString
                Dic_FT("FT{0}".FormatWith(x)) = FT.ToString
                Dic_CT("CT{0}".FormatWith(x)) = ct

                ' For students flagged CEIOuNEE the mark columns show "-", while absences and CT
                ' are still printed.
                If item.Value.CEIOuNEE Then
                    Dic_CPP("CPP{0}".FormatWith(x)) = "-"
                    Dic_MAC("MAC{0}".FormatWith(x)) = "-"

                    Dic_CAP("CAP{0}".FormatWith(x)) = "-"
                    Dic_CPE("CPE{0}".FormatWith(x)) = "-"
                    Dic_CF("CF{0}".FormatWith(x)) = "-"
                    Dic_CR("CR{0}".FormatWith(x)) = "-"
                Else
                    Dic_CPP("CPP{0}".FormatWith(x)) = cpp.ToString
                    Dic_MAC("MAC{0}".FormatWith(x)) = mac.ToString

                    Dic_CAP("CAP{0}".FormatWith(x)) = cap
                    Dic_CPE("CPE{0}".FormatWith(x)) = cpe
                    Dic_CF("CF{0}".FormatWith(x)) = cf
                    Dic_CR("CR{0}".FormatWith(x)) = CR
                End If

            Next

            ' All nine dictionaries are applied to the same row object; their key sets do not
            ' overlap, so the order of these calls does not matter.
            utilService.SetValuesOfDictionaryTo(Dic_CPP, fnota1)
            utilService.SetValuesOfDictionaryTo(Dic_CT, fnota1)
            utilService.SetValuesOfDictionaryTo(Dic_MAC, fnota1)
            utilService.SetValuesOfDictionaryTo(Dic_FT, fnota1)
            utilService.SetValuesOfDictionaryTo(Dic_FI, fnota1)

            utilService.SetValuesOfDictionaryTo(Dic_CAP, fnota1)
            utilService.SetValuesOfDictionaryTo(Dic_CPE, fnota1)
            utilService.SetValuesOfDictionaryTo(Dic_CF, fnota1)
            utilService.SetValuesOfDictionaryTo(Dic_CR, fnota1)


            '  Averbamento
            Dim Averbamento As AverbAngola
            Averbamento = calcService.GetAverbamento(item.Value.MatriculaId, dto.PK_Turma, dto.Periodo)
            Dim sObj As String = ""
            ' Cancelled and transferred students show the enum description and add nothing to the
            ' legend.
            If Averbamento.IsIn(AverbAngola.Anulou, AverbAngola.Transferido) Then
                fnota1.Averbamentos = Averbamento.GetDescription
            Else
                ' Codes 3 to 6 and the two failure cases print a short letter in the row, and
                ' their full text is collected for the report's legend. Code 7 prints its text
                ' directly and adds no legend entry.
                Select Case Averbamento

                    Case 3
                        fnota1.Averbamentos = "a)"
                        sObj = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"

                    Case 4
                        fnota1.Averbamentos = "b)"
                        sObj = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"

                    Case 5
                        fnota1.Averbamentos = "c)"
                        sObj = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"

                    Case 6
                        fnota1.Averbamentos = "d)"
                        sObj = "d) - Transferido"
                    Case 7
                        fnota1.Averbamentos = "Admitido a Exame"
                        sObj = ""
                    Case AverbAngola.ReprovacaoPorFalta
                        fnota1.Averbamentos = "e)"
                        sObj = AverbAngola.ReprovacaoPorFalta.GetDescription
                    Case AverbAngola.OutraReprovacao
                        fnota1.Averbamentos = "f)"
                        sObj = AverbAngola.OutraReprovacao.GetDescription
                    Case Else
                        fnota1.Averbamentos = Averbamento.GetDescription
                End Select
                ' The legend keeps each text only once, however many students share it.
                If sObj <> "" AndAlso Not lOutrosAvb.Contains(sObj) Then
                    lOutrosAvb.Add(sObj)
                End If
            End If

            'sobreposicoes
            If item.Value.SituacaoId = EstadoMatricula.Anulada Then
                ' These enrolment-state checks run last and replace any averbamento text with the
                ' state and its date in dd/mm/yyyy. A legend entry already added for this student
                ' remains in lOutrosAvb.
                fnota1.Averbamentos = "Anulou Matricula (" & item.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If item.Value.SituacaoId = EstadoMatricula.Transferido Then
                fnota1.Averbamentos = "Transferido (" & item.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If item.Value.SituacaoId = EstadoMatricula.ExcluidoPorFaltas Then
                fnota1.Averbamentos = "Excluido por Faltas (" & item.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If item.Value.SituacaoId = EstadoMatricula.MudouTurma Then
                fnota1.Averbamentos = "Mudou de Turma (" & item.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If

            fnotas.Add(fnota1)

        Next

        ' The period label becomes, for example, "2.º Trimestre". The legend is joined with "; ".
        ' The column label is "CE" for the listed year ids and "CPE" for all others.
        Dim report = New Relatorios.Alunos.AN16(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto,
                                                        turmaService.DaNomeAnoTurma(dto.PK_Turma),
                                                        escolaService.DaNomeEscolaPelaTurma(dto.PK_Turma),
                                                        String.Concat(dto.Periodo.ToString, ".º Trimestre"),
                                                        turmaService.DaDesignacaoTurma(dto.PK_Turma),
                                                        "", footer.TituloSecretario, footer.Secretario, footer.DT,
                                                        footer.TituloDocente, footer.NomeOrgaoGestao,
                                                        footer.OrgaoGestao, footer.EscondeData, footer.EscondeDiretor,
                                                        footer.EscondeDT,
                                                        footer.EscondeSecretario, "", String.Join("; ", lOutrosAvb),
                                                        observacoes, "PAUTA DE AVALIAÇÃO",
                                                        If(turmaService.DaIDAnoPeloIDTurma(dto.PK_Turma).IsIn(74, 77, 80),
                                                           "CE", "CPE"))
        report.AddRows(fnotas)
        ' fnota carries only the Disc{n}doCabecalho values, and here it becomes the table header
        ' row.
        report.SetCabecalhoDaTabela(fnota)
        report.SetToReport()

        ' Each call appends one page in the chosen format; PrintIt publishes them all together at
        ' the end.
        AddPage(report, _Tipo, False)

    End Sub

End Class
