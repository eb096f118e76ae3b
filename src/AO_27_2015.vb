' Builds a class evaluation sheet report with final marks, exam marks and absences for each
' subject, as one page per class. A click publishes a message, checks that a class is selected in
' the session, and opens a format dialog. The chosen format goes to Imprime, which packs session
' values into a MyData and runs JoinPages in an ASyncTask, with PrintIt as its follow-up.
' JoinPages loads each class's subjects and students, fills Nota rows through name-keyed
' dictionaries and adds a report page, and PrintIt then publishes the pages. _Tipo and _Extensao
' are set before the task starts and are read later by AddPage and Publish.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.[Shared]
Imports InovarServices
Imports InovarServices.Angola
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.TurmaService
Imports Relatorios.Alunos
Imports Telerik.Reporting

Public Class AO_27a_2021
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Carries the request from the UI thread into the background task. PK_Turma is overwritten for
    ''' each class in JoinPages, so during a run it holds the class now being printed.
    ''' </summary>
    Protected Class MyData
        Inherits DTOReport

        Public Property Periodo As Integer
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Property anoLetivo As Integer
        ''' <summary>
        ''' When False, the FT and FI columns are summed over all three periods instead of period 3
        ''' only.
        ''' </summary>
        Public Property totalFaltas As Boolean

        Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer,
                       periodo As Integer, anoLetivo As Integer, totalFaltas As Boolean)
            Me.totalFaltas = totalFaltas
            PKs_Turma = pksTurma
            PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.anoLetivo = anoLetivo
        End Sub
    End Class

    ''' <summary>
    ''' Starts as True. Print(send) replaces it for calls made through the interface, and the click
    ''' path reuses whatever value is already there.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Filled by PrintIt after every page is added, and exposed through the PDF property.
    ''' </summary>
    Dim _pdf As Byte()
    Private _Tipo As DownloadContentType
    Private _Extensao As String

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.ManuaisEscolares}
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Every ReportDataNeeded value is set to False first, so each has a key, and then only Turma
    ''' and Turmas are marked as required.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim x As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each i As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                x(i) = False
            Next

            x(ReportDataNeeded.Turma) = True
            x(ReportDataNeeded.Turmas) = True

            Return x
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "AO27")
        ButtonToolTip = "Pauta C EJ (com faltas)"
        ' A button click runs the parameterless Print, not the interface overload.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))
        Dim sh As SessionHelper = SessionHelper.GetFromSession
        ' The print stops with a warning only when there is neither a single class nor a class
        ' list. Either one is enough to go on.
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' The dialog offers PDF, DOC or Excel and calls Imprime back with the chosen format,
        ' extension and options.
        PrePrint.Open(AddressOf Imprime,
                      {Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})})
    End Sub

    Private Sub Imprime(param As PrePrintDTO)
        _Tipo = param.Formato
        _Extensao = param.Extensao
        ' The period is always forced to 3, so GetDadoParaRelatorio takes its final-period branch
        ' and GetRelatorio reads the third observation entry.
        param.Periodo = 3

        Dim sh As SessionHelper = SessionHelper.GetFromSession
        Dim dto As New MyData(sh.Report.Turmas.Keys.ToList,
                              sh.Report.FK_Turma,
                              param.Periodo,
                              sh.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication.Config.TotalAulasFaltasPorPeriodo)
        ' JoinPages gets dto as its argument and PrintIt runs after it, so all pages are added
        ' before Publish reads them.
        Dim tarefa As New ASyncTask(300, "", Nothing)
        tarefa.Run(AddressOf JoinPages, dto, AddressOf PrintIt)
    End Sub

    Private Sub JoinPages(param As Object)
        Dim dto As MyData = CType(param, MyData)

        ' When the class list has entries, each one is printed in turn and FK_Turma is ignored.
        ' Otherwise only the single FK_Turma is printed.
        If dto.PKs_Turma.Count > 0 Then
            For Each pkTurma As Integer In dto.PKs_Turma
                dto.PK_Turma = pkTurma
                ImprimeMapa031(dto)
            Next
        Else
            ImprimeMapa031(dto)
        End If
    End Sub

    Private Sub PrintIt()
        _pdf = Publish(_send, _Tipo, _Extensao, "", False)
    End Sub

    Private Sub ImprimeMapa031(dto As MyData)

        ' The order of this list sets the column numbers, 1 to n. Spaces are removed from the
        ' abbreviations before they become column headers.
        Dim stackDTOdisciplinas As Stack(Of DTODisciplinasTurma) = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack
        Dim lDisciplinas = New List(Of DTODisciplinasTurma)
        For Each d As DTODisciplinasTurma In stackDTOdisciplinas
            d.Abreviatura = UtilService.RemoveEspacosDisciplina(d.Abreviatura)
            lDisciplinas.Add(d)
        Next
        ImprimeMapa(lDisciplinas, dto)
    End Sub

    ''' <summary>
    ''' Student order comes from the configuration: alphabetical first, then process number, then
    ''' class order number. The dictionary is filled in that order and is later enumerated to build
    ''' the rows.
    ''' </summary>
    Private Function GetStudentsViewModel(idTurma As Integer, ano As Integer, periodo As Integer) As Dictionary(Of Integer, AlunoAvaliar)
        Dim lAlunos As List(Of DTOAlunosTurma) = New TurmaService().DaListaAlunosTurma(idTurma)
        Dim config = New InovarDal.DALENSINOBASICO.Configuracao(1)
        If config.OrdenarPautasAlfabeticamente Then
            lAlunos = lAlunos.OrderBy(Function(x) x.NomeAluno).ToList
        ElseIf config.NumeroNaPautaProcesso Then
            lAlunos = lAlunos.OrderBy(Function(x) x.NumeroProcesso).ToList
        Else
            lAlunos = lAlunos.OrderBy(Function(x) x.NumeroOrdemTurma).ToList
        End If
        Dim hash = New Dictionary(Of Integer, AlunoAvaliar)

        For Each aluno In lAlunos
            ' Students with FK_SituacaoMatricula 9 get no row. Because the entry is set by key, a
            ' student listed twice keeps only the last evaluation.
            If aluno.FK_SituacaoMatricula <> 9 Then
                hash(aluno.FK_Aluno) = New AvaliacaoPorAluno2021().GetAluno(aluno.FK_Aluno, ano, idTurma)
            End If
        Next

        Return hash
    End Function

    Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
        'NOVA OPTIMIZACAOO MAPA031
        Dim bigData = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)

        ' A class with no included students adds no page, so a multi-class print skips it without
        ' a message.
        If bigData.Count = 0 Then Exit Sub

        Dim dic As New Dictionary(Of String, Object)
        ' The header keys are numbered like the row keys. For example, three subjects give
        ' Disc1doCabecalho to Disc3doCabecalho, which are copied onto the header Nota.
        For i As Integer = 1 To lDisciplinas.Count
            dic("Disc{0}doCabecalho".FormatWith(i)) = lDisciplinas(i - 1).Abreviatura
        Next

        Dim servicoUtil As New InovarServices.GLOBAL_.UtilService
        Dim cabecalho As New Relatorios.Formula.Nota
        servicoUtil.SetValuesOfDictionaryTo(dic, cabecalho)

        Dim legenda As New List(Of String)
        ' legenda is filled with each footnote text used by the rows and becomes part of the
        ' report footer.
        Dim d As List(Of Relatorios.Formula.Nota) = GetDadoParaRelatorio(bigData, lDisciplinas, dto, legenda)

        Dim report = GetRelatorio(dto, cabecalho, d, legenda)

        ' Adds this class's report as one page in the format chosen in the dialog.
        AddPage(report, _Tipo, False)
    End Sub

    Private Function GetDadoParaRelatorio(bigData As Dictionary(Of Integer, AlunoAvaliar),
                                          lDisciplinas As IEnumerable(Of DTODisciplinasTurma),
                                          dto As MyData, ByRef legenda As List(Of String)) As List(Of Relatorios.Formula.Nota)
        Dim lista As New List(Of Relatorios.Formula.Nota)

        Dim servicoUtil As New InovarServices.GLOBAL_.UtilService
        Dim calculoAverbamentos As New CalculoDeAverbamentosAngola

        ' Maps each student id to its process number and name. [Try] returns (0, "") for a missing
        ' id, so that row shows 0 and a blank name.
        Dim hash = UtilService.HashProcessosENomesAlunos(bigData.Keys)

        For Each aluno In bigData
            Dim n As New Relatorios.Formula.Nota
            Dim processoENome = [Try](hash, aluno.Key, Tuple.Create(0, ""))
            n.Num_Matricula = processoENome.Item1.ToString
            n.Nome = processoENome.Item2

            Dim dic_MFD As New Dictionary(Of String, Object)
            Dim dic_EXAR As New Dictionary(Of String, Object)
            Dim dic_FI As New Dictionary(Of String, Object)
            Dim dic_FT As New Dictionary(Of String, Object)
            Dim dic_EXA As New Dictionary(Of String, Object)
            Dim dic_MF As New Dictionary(Of String, Object)
            ' i counts from 1 to match the Disc{i} header keys, so column i means the same subject
            ' in the header and in every row.
            For i As Integer = 1 To lDisciplinas.Count
                Dim disciplinaDaTurma = lDisciplinas(i - 1)
                ' If the student has no evaluation for this subject, the marks stay blank and both
                ' absence counts stay 0.
                Dim disciplinaAvaliar = aluno.Value.Disciplinas.Find(Function(x) x.DisciplinaId = disciplinaDaTurma.PK_Disciplina)

                Dim MFD = ""
                Dim EXA = ""
                Dim EXAR = ""
                Dim MF = ""
                Dim FT As Integer = 0
                Dim FI As Integer = 0

                If disciplinaAvaliar IsNot Nothing Then

                    Select Case dto.Periodo
                        Case 3

                            ' A non-numeric exam-resit mark is shown as "-".
                            EXAR = If(IsNumeric(disciplinaAvaliar.EXAR), disciplinaAvaliar.EXAR, "-")
                            ' A numeric MFD is rounded to two decimals, away from zero, so 12.125
                            ' becomes 12.13. Text values are passed through unchanged.
                            MFD = If(IsNumeric(disciplinaAvaliar.MFD), Math.Round(CDbl(disciplinaAvaliar.MFD), 2, MidpointRounding.AwayFromZero).ToString, disciplinaAvaliar.MFD)

                            EXA = disciplinaAvaliar.EXA
                            ' A non-numeric MF (blank, a dash or a word) is kept as it is. A numeric
                            ' MF is converted with CDbl, and "N0" formats it with no decimals.
                            Dim _MF = If(IsNumeric(disciplinaAvaliar.MF), CDbl(disciplinaAvaliar.MF).ToString("N0"), disciplinaAvaliar.MF)
                            ' The formatted MF is shown only when MT3 is numeric. Otherwise the
                            ' MT3 text takes its place.
                            MF = If(IsNumeric(disciplinaAvaliar.MT3), _MF, disciplinaAvaliar.MT3)
                            ' FT adds justified and unjustified period-3 absences. For example,
                            ' FJ3 = 2 and FI3 = 1 give FT 3 and FI 1.
                            FT = (disciplinaAvaliar.FJ3 + disciplinaAvaliar.FI3)
                            FI = disciplinaAvaliar.FI3
                    End Select


                    ' This replaces the period-3 counts with whole-year sums. For example,
                    ' FJ1..FJ3 = 1, 1, 0 and FI1..FI3 = 1, 0, 2 give FT 5 and FI 3.
                    If Not dto.totalFaltas Then
                        FT = disciplinaAvaliar.FJ1 + disciplinaAvaliar.FJ2 + disciplinaAvaliar.FJ3 + disciplinaAvaliar.FI1 + disciplinaAvaliar.FI2 + disciplinaAvaliar.FI3
                        FI = disciplinaAvaliar.FI1 + disciplinaAvaliar.FI2 + disciplinaAvaliar.FI3

                    End If

                End If

                ' Both branches below write these keys again, so these first values are always
                ' overwritten.
                dic_FI("FI{0}".FormatWith(i)) = FI.ToString
                dic_FT("FT{0}".FormatWith(i)) = FT.ToString

                ' Students flagged CEIOuNEE show "-" in every column for every subject, whatever
                ' their evaluations hold.
                If aluno.Value.CEIOuNEE Then
                    dic_MFD("MFD{0}".FormatWith(i)) = "-"
                    dic_EXA("EXA{0}".FormatWith(i)) = "-"
                    dic_EXAR("EXAR{0}".FormatWith(i)) = "-"
                    dic_MF("MF{0}".FormatWith(i)) = "-"
                    dic_FT("FT{0}".FormatWith(i)) = "-"
                    dic_FI("FI{0}".FormatWith(i)) = "-"

                Else

                    dic_MFD("MFD{0}".FormatWith(i)) = MFD
                    dic_EXA("EXA{0}".FormatWith(i)) = EXA
                    dic_EXAR("EXAR{0}".FormatWith(i)) = EXAR
                    dic_MF("MF{0}".FormatWith(i)) = MF
                    dic_FT("FT{0}".FormatWith(i)) = FT.ToString
                    dic_FI("FI{0}".FormatWith(i)) = FI.ToString

                End If
            Next

            ' The six dictionaries use different key prefixes, so copying them onto the same Nota
            ' in any order sets separate members.
            servicoUtil.SetValuesOfDictionaryTo(dic_MFD, n)
            servicoUtil.SetValuesOfDictionaryTo(dic_EXA, n)
            servicoUtil.SetValuesOfDictionaryTo(dic_FT, n)
            servicoUtil.SetValuesOfDictionaryTo(dic_FI, n)
            servicoUtil.SetValuesOfDictionaryTo(dic_EXAR, n)
            servicoUtil.SetValuesOfDictionaryTo(dic_MF, n)

            ' The annotation is looked up by enrolment, class and period, with Nenhum passed to
            ' the call.
            Dim avr = calculoAverbamentos.GetAverbamento(aluno.Value.MatriculaId, dto.PK_Turma, dto.Periodo, AverbAngola.Nenhum)

            ' Exam and extraordinary-evaluation annotations show their description directly and
            ' add no footnote.
            If avr.IsIn(AverbAngola.Exame, AverbAngola.AvaliacaoExtraordinaria) Then
                n.Averbamentos = avr.GetDescription
            Else
                Dim leg As String = ""
                ' The other annotations show a short marker such as "a)" and add the full text to
                ' the legend once. Admitido_A_Exame shows plain text and adds no legend, and any
                ' other value shows its description.
                Select Case avr
                    Case AverbAngola.CurriculoAlternativo
                        n.Averbamentos = "a)"
                        leg = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"
                    Case AverbAngola.DoencaSumativa
                        n.Averbamentos = "b)"
                        leg = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"
                    Case AverbAngola.DataAdmissao
                        n.Averbamentos = "c)"
                        leg = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"
                    Case AverbAngola.Transferido
                        n.Averbamentos = "d)"
                        leg = "d) - Transferido"
                    Case AverbAngola.Admitido_A_Exame
                        n.Averbamentos = "Admitido a Exame"
                        leg = ""
                    Case AverbAngola.RendimentoInsuficiente
                        n.Averbamentos = "e)"
                        leg = AverbAngola.RendimentoInsuficiente.GetDescription
                    Case AverbAngola.Assistente
                        n.Averbamentos = "f)"
                        leg = AverbAngola.Assistente.GetDescription
                    Case Else
                        n.Averbamentos = avr.GetDescription
                End Select
                If leg <> "" AndAlso Not legenda.Contains(leg) Then legenda.Add(leg)
            End If

            ' These status checks run after the annotation, so statuses 2, 3, 4, 7 and 9 replace
            ' it with the status text and date, whatever was set above.
            If aluno.Value.SituacaoId = 2 Then
                n.Averbamentos = "Anulou Matricula (" & aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If aluno.Value.SituacaoId = 3 Then
                n.Averbamentos = "Transferido (" & aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If aluno.Value.SituacaoId = 4 Then
                n.Averbamentos = "Excluido por Faltas (" & aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If aluno.Value.SituacaoId = 7 Then
                n.Averbamentos = "Mudou de Turma (" & aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If

            If aluno.Value.SituacaoId = 9 Then
                n.Averbamentos = "Assistente (" & aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If

            lista.Add(n)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Overridable so the derived class can build the same report with a different flag. The
    ''' observation list is indexed by Periodo - 1, which is index 2 when the period is 3.
    ''' </summary>
    Protected Overridable Function GetRelatorio(dto As MyData, cabecalhoRelatorio As Relatorios.Formula.Nota, lista As List(Of Relatorios.Formula.Nota), legenda As List(Of String)) As Report
        Dim servicoEscola As New GLOBAL_.EscolaService
        Dim servicoTurma As New TurmaService
        Dim servicoNovoLayout As New TurmaServiceNovoLayout
        Dim observacaoTurma As String = servicoNovoLayout.DaListaObservacoesTurma(dto.PK_Turma)(dto.Periodo - 1)
        Dim f = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
        ' Footer text that explains the column abbreviations used in the row keys.
        Dim infoRodape As String = "MFD - Média Final da Disciplina; EXA - Classificação do Exame; EXAR - Classificação do Exame de Recurso; MF - Média Final; FT - Faltas Totais; FI - Faltas Injustificadas"
        Dim AutorizaCurso9classesMESCIES30042021 As Boolean = False
        ' The final report argument is True only when the class's year id is 74, 77 or 80.
        If servicoTurma.DaIDAnoPeloIDTurma(dto.PK_Turma).IsIn(74, 77, 80) Then
            AutorizaCurso9classesMESCIES30042021 = True
        End If

        Dim report = New AN27_2021(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, servicoTurma.DaNomeAnoTurma(dto.PK_Turma), servicoEscola.DaNomeEscolaPelaTurma(dto.PK_Turma),
                                         servicoTurma.DaDesignacaoTurma(dto.PK_Turma), infoRodape, f.DT,
                                         f.TituloDocente, f.NomeOrgaoGestao, f.EscondeDiretor, f.EscondeDT, "", String.Join("; ", legenda), observacaoTurma, "PAUTA DE AVALIAÇÃO", AutorizaCurso9classesMESCIES30042021)
        ' Rows are added first, then the table header, and then SetToReport is called.
        report.AddRows(lista)
        report.SetCabecalhoDaTabela(cabecalhoRelatorio)
        report.SetToReport()
        Return report
    End Function
End Class

''' <summary>
''' Reuses the whole print pipeline. Only the button texts and the year ids that set the final
''' report flag are different.
''' </summary>
Public Class AO_27b_2021
    Inherits AO_27a_2021

    ''' <summary>
    ''' Runs after the base constructor, so it replaces the labels but keeps the base click binding.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "AO27b")
        ButtonToolTip = "Pauta C EJ (com CR)"
    End Sub

    Protected Overrides Function GetRelatorio(dto As MyData, cabecalhoRelatorio As Relatorios.Formula.Nota,
                                              lista As List(Of Relatorios.Formula.Nota), legenda As List(Of String)) As Report
        Dim servicoEscola As New GLOBAL_.EscolaService
        Dim servicoTurma As New TurmaService
        Dim servicoNovoLayout As New TurmaServiceNovoLayout
        Dim observacaoTurma As String = servicoNovoLayout.DaListaObservacoesTurma(dto.PK_Turma)(dto.Periodo - 1)
        Dim f = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
        Dim infoRodape As String = "MFD - Média Final da Disciplina; EXA - Classificação do Exame; EXAR - Classificação do Exame de Recurso; MF - Média Final; FT - Faltas Totais; FI - Faltas Injustificadas"

        ' The flag also starts True for year ids 70 and 72, and the check below still adds 74, 77
        ' and 80.
        Dim AutorizaCurso9classesMESCIES30042021 As Boolean = servicoTurma.DaIDAnoPeloIDTurma(dto.PK_Turma).IsIn(70, 72)
        If servicoTurma.DaIDAnoPeloIDTurma(dto.PK_Turma).IsIn(74, 77, 80) Then
            AutorizaCurso9classesMESCIES30042021 = True
        End If

        Dim report = New AN27_2021(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, servicoTurma.DaNomeAnoTurma(dto.PK_Turma),
                                         servicoEscola.DaNomeEscolaPelaTurma(dto.PK_Turma),
                                         servicoTurma.DaDesignacaoTurma(dto.PK_Turma), infoRodape, f.DT, f.TituloDocente, f.NomeOrgaoGestao, f.EscondeDiretor, f.EscondeDT, "",
                                         String.Join("; ", legenda), observacaoTurma, "PAUTA DE AVALIAÇÃO", AutorizaCurso9classesMESCIES30042021)
        report.AddRows(lista)
        report.SetCabecalhoDaTabela(cabecalhoRelatorio)
        report.SetToReport()
        Return report
    End Function
End Class
