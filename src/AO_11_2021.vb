' Builds a per-class term evaluation sheet (the MAC, PP, PT, MT and final-average columns plus
' absences) as a report page and publishes it in the format the user picks. The button click runs
' Print, which checks that the session has a class and opens the pre-print dialog. The dialog
' calls Imprime, which stores the chosen format in fields and runs JoinPages on an ASyncTask.
' JoinPages adds one page per selected class through ImprimeMapa031 and ImprimeMapa. PrintIt then
' publishes all pages using the stored fields.
Imports CrystalDecisions.Shared
Imports System.Linq
Imports InovarServices.Angola
Imports InovarServices.DALDTOs

Public Class AO_11_2021
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "fields"
    ''' <summary>
    ''' Send flag passed to Publish; Print(send) can clear it for one run, and PrintIt sets it back
    ''' to True afterwards.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Output of the last Publish call, exposed through the PDF property.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Format chosen in the pre-print dialog; Imprime sets it, and AddPage and Publish read it
    ''' later, so it must be set before the async work starts.
    ''' </summary>
    Private _Tipo As InovarMais.Core.Shared.DownloadContentType

    ''' <summary>
    ''' Parameter object passed through the async task; JoinPages overwrites PK_Turma for each class
    ''' in the loop, so the same instance serves every page.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer,
                       anoLetivo As Integer, totalFaltas As Boolean)
            Me.totalFaltas = totalFaltas
            PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.anoLetivo = anoLetivo
        End Sub
        Public Property Periodo() As Integer
        Public Property PKs_Turma() As List(Of Integer)
        Public Property PK_Turma() As Integer
        Public Property anoLetivo() As Integer

        Public Property totalFaltas As Boolean
    End Class

#End Region
#Region "properties"
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Derived from the button text, so it depends on the constructor having set ButtonText.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get

            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasico}
        End Get
    End Property

#End Region

#Region "methods"

    ''' <summary>
    ''' Entry point for callers outside the button; the send value only lasts for this run because
    ''' PrintIt resets it.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Every ReportDataNeeded value is first set to False so the dictionary has a key for each one;
    ''' only the single class and the class list are then marked as needed.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(item) = False
            Next
            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Turmas) = True
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' The button text gets the certification suffix from PrintHelper, and the click is wired to
    ''' the private Print, not to Print(send).
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO11")
        ButtonToolTip = "Pauta de avaliação trimestral (MAC, PP, PT, MT), com faltas"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Output file extension from the pre-print dialog, read by PrintIt when publishing.
    ''' </summary>
    Private _Extensao As String

    ''' <summary>
    ''' Announces the click on the bus, then checks the session before showing any dialog.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))
        Dim s = SessionHelper.GetFromSession()
        ' Stops only when neither a single class nor a class list is selected; either one is
        ' enough to continue.
        If s.Report.FK_Turma = 0 AndAlso s.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        ' Asks for the term and the output format (PDF, DOC or Excel); Imprime runs only when the
        ' dialog confirms.
        PrePrint.Open(AddressOf Imprime,
                          Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}),
                           Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))

    End Sub


    ''' <summary>
    ''' Callback from the pre-print dialog; it copies the format and extension into fields because
    ''' PrintIt runs later, after the task finishes, with no parameters.
    ''' </summary>
    Private Sub Imprime(param As PrePrintDTO)
        _Tipo = param.Formato
        _Extensao = param.Extensao

        Dim s = SessionHelper.GetFromSession()
        ' TotalAulasFaltasPorPeriodo from the application config becomes totalFaltas, which
        ' decides whether absences are counted per term or over the whole year.
        Dim dto As New MyData(s.Report.Turmas.Keys.ToList, s.Report.FK_Turma, param.Periodo, s.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication.Config.TotalAulasFaltasPorPeriodo)

        Dim t As New ASyncTask(300, "", Nothing)
        ' JoinPages runs with dto as its argument, and PrintIt runs after it to publish the pages
        ' that were added.
        t.Run(AddressOf JoinPages, dto, AddressOf PrintIt)
    End Sub
    ''' <summary>
    ''' With a class list, one page is added per class, in the list's order; with an empty list, it
    ''' falls back to the single PK_Turma taken from the session.
    ''' </summary>
    Private Sub JoinPages(param As Object)
        Dim dto As MyData = param

        If dto.PKs_Turma.Count > 0 Then
            For Each item In dto.PKs_Turma
                dto.PK_Turma = item
                ImprimeMapa031(dto)
            Next
        Else
            ImprimeMapa031(dto)
        End If


    End Sub
    ''' <summary>
    ''' Publishes every page that AddPage added during this run, then restores the default send
    ''' flag.
    ''' </summary>
    Private Sub PrintIt()
        _pdf = Publish(_send, _Tipo, _Extensao, "", False)
        _send = True
    End Sub
    ''' <summary>
    ''' Loads the class's disciplines, including the articulated-teaching ones, and strips spaces
    ''' from their abbreviations before they become column headers.
    ''' </summary>
    Private Sub ImprimeMapa031(dto As MyData)
        Dim lDisciplinas As Stack(Of DTODisciplinasTurma) = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack

        For Each discT As DTODisciplinasTurma In lDisciplinas
            discT.Abreviatura = InovarServices.EnsinoBasico.UtilService.RemoveEspacosDisciplina(discT.Abreviatura)
        Next
        ImprimeMapa(lDisciplinas, dto)
    End Sub
    ''' <summary>
    ''' Returns the evaluation data for each student, keyed by student id, filled in the order the
    ''' configuration selects.
    ''' </summary>
    Private Function GetStudentsViewModel(idTurma As Integer, ano As Integer, periodo As Integer) As Dictionary(Of Integer, AlunoAvaliar)
        Dim lAlunos As New List(Of DTOAlunosTurma)
        Dim ts As New InovarServices.EnsinoBasico.TurmaService
        lAlunos = ts.DaListaAlunosTurma(idTurma)
        Dim cfg As New InovarDal.DALENSINOBASICO.Configuracao(1)
        Dim outAvaliacoes As New Dictionary(Of Integer, AlunoAvaliar)
        ' Sorting is by name when alphabetical order is on, otherwise by process number when that
        ' option is on, otherwise by the student's number in the class.
        If cfg.OrdenarPautasAlfabeticamente Then
            lAlunos = lAlunos.OrderBy(Function(x) x.NomeAluno).ToList
        ElseIf cfg.NumeroNaPautaProcesso Then
            lAlunos = lAlunos.OrderBy(Function(x) x.NumeroProcesso).ToList
        Else
            lAlunos = lAlunos.OrderBy(Function(x) x.NumeroOrdemTurma).ToList
        End If
        Dim avaliacoes As New AvaliacaoPorAluno2021()
        For Each aluno As DTOAlunosTurma In lAlunos
            ' Students with enrolment situation 9 are left out of the sheet entirely.
            If aluno.FK_SituacaoMatricula <> 9 Then
                outAvaliacoes(aluno.FK_Aluno) = avaliacoes.GetAluno(aluno.FK_Aluno, ano, idTurma)
            End If

        Next
        Return outAvaliacoes
    End Function
    ''' <summary>
    ''' Builds one report page for a class and adds it to the pending output.
    ''' </summary>
    Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
        Dim lAlunos = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)
        ' A class with no students to evaluate adds no page, so a class list can yield fewer pages
        ' than classes.
        If lAlunos.Count = 0 Then
            Return
        End If
        Dim escs = New InovarServices.GLOBAL_.EscolaService()
        Dim ts = New InovarServices.EnsinoBasico.TurmaService()
        Dim ts2 = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()
        Dim calc = New CalculoDeAverbamentosAngola()

        Dim auxS = ts2.DaListaObservacoesTurma(dto.PK_Turma)
        ' The observations list is zero-based by term, so term 1 reads index 0.
        Dim strObs = auxS(dto.Periodo - 1)
        Dim pie = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
        Dim dCabecalho As New Dictionary(Of String, Object)


        ' Header keys use the discipline's 1-based position (Disc1doCabecalho, Disc2doCabecalho,
        ' …), the same numbering the grade keys use below, so header n and grade column n match.
        For count As Integer = 1 To lDisciplinas.Count
            dCabecalho($"Disc{count}doCabecalho") = lDisciplinas.ElementAtOrDefault(count - 1).Abreviatura
        Next

        Dim srv = New InovarServices.GLOBAL_.UtilService()
        Dim notaEmpty As New Relatorios.Alunos.AN11_2021.Formula.Nota
        ' The header values are copied onto an otherwise empty Nota, which is later passed to
        ' SetCabecalhoDaTabela as the table header.
        srv.SetValuesOfDictionaryTo(dCabecalho, notaEmpty)

        ' Class years 74, 77 and 80 count as regular teaching; for them the final column is MFD
        ' and the legend changes.
        Dim isEnsinoRegular As Boolean = UiExtensions.IsIn(New InovarDal.DALENSINOBASICO.Turma(dto.PK_Turma).Fk_Ano, 74, 77, 80)

        Dim colMedia = If(isEnsinoRegular, "MFD", "MF")

        Dim notas As New List(Of Relatorios.Alunos.AN11_2021.Formula.Nota)
        Dim leg As New List(Of String)

        ' Each student becomes one Nota row, with its columns filled from numbered dictionaries,
        ' one entry per discipline.
        For Each aluK In lAlunos
            Dim not1 As New Relatorios.Alunos.AN11_2021.Formula.Nota

            Dim aluno As New InovarDal.DALIDENT.IdentAluno(aluK.Key)
            not1.Num_Matricula = aluno.NumeroProcesso
            not1.Nome = aluno.Nome


            Dim dicValoresPP As New Dictionary(Of String, Object)
            Dim dicValoresMAC As New Dictionary(Of String, Object)
            Dim dicValoresPT As New Dictionary(Of String, Object)
            Dim dicValoresMT As New Dictionary(Of String, Object)
            Dim dicValoresMF As New Dictionary(Of String, Object)
            Dim dicFaltTotal As New Dictionary(Of String, Object)
            Dim dicFaltInj As New Dictionary(Of String, Object)

            ' For each discipline, the student's evaluation is looked up by discipline id.
            For count As Integer = 1 To lDisciplinas.Count
                Dim currentDisc = lDisciplinas.ElementAtOrDefault(count - 1)
                'avaliaco
                Dim avaliacaoAluno = aluK.Value.Disciplinas.Find(Function(x) x.DisciplinaId = currentDisc.PK_Disciplina)
                Dim mt As String = ""
                Dim faltT As Integer = 0
                Dim faltIn As Integer = 0
                Dim PT As Double = 0
                Dim PP As Double = 0
                Dim MAC As Double = 0
                Dim MF As Double = 0
                ' With no evaluation for the discipline, all values stay at zero or empty and are
                ' written as such below.
                If avaliacaoAluno IsNot Nothing Then

                    ' Only terms 1 to 3 fill values. MF is read only in term 3, so in terms 1 and
                    ' 2 it stays 0 and shows as "--".
                    Select Case dto.Periodo
                        Case 1
                            PT = Math.Round(Utils.CDouble(avaliacaoAluno.PT1), 2, MidpointRounding.AwayFromZero)
                            PP = Math.Round(Utils.CDouble(avaliacaoAluno.PP1), 2, MidpointRounding.AwayFromZero)
                            MAC = Math.Round(Utils.CDouble(avaliacaoAluno.MAC1), 2, MidpointRounding.AwayFromZero)
                            ' A numeric MT is rounded to two decimals and stored as text; a
                            ' non-numeric MT is kept as it stands.
                            If IsNumeric(avaliacaoAluno.MT1) Then
                                mt = Math.Round(Utils.CDouble(avaliacaoAluno.MT1), 2, MidpointRounding.AwayFromZero)
                            Else
                                mt = avaliacaoAluno.MT1
                            End If
                            faltT = avaliacaoAluno.FJ1 + avaliacaoAluno.FI1
                            faltIn = avaliacaoAluno.FI1
                        Case 2
                            PT = Math.Round(Utils.CDouble(avaliacaoAluno.PT2), 2, MidpointRounding.AwayFromZero)
                            PP = Math.Round(Utils.CDouble(avaliacaoAluno.PP2), 2, MidpointRounding.AwayFromZero)
                            MAC = Math.Round(Utils.CDouble(avaliacaoAluno.MAC2), 2, MidpointRounding.AwayFromZero)
                            If IsNumeric(avaliacaoAluno.MT2) Then
                                mt = Math.Round(Utils.CDouble(avaliacaoAluno.MT2), 2, MidpointRounding.AwayFromZero)
                            Else
                                mt = avaliacaoAluno.MT2
                            End If
                            faltT = avaliacaoAluno.FJ2 + avaliacaoAluno.FI2
                            faltIn = avaliacaoAluno.FI2
                        Case 3
                            ' In term 3 a regular-teaching class gets no PT, so PT stays 0 and
                            ' shows as "--".
                            If Not isEnsinoRegular Then
                                PT = Math.Round(Utils.CDouble(avaliacaoAluno.PT3), 2, MidpointRounding.AwayFromZero)
                            End If
                            PP = Math.Round(Utils.CDouble(avaliacaoAluno.PP3), 2, MidpointRounding.AwayFromZero)
                            MAC = Math.Round(Utils.CDouble(avaliacaoAluno.MAC3), 2, MidpointRounding.AwayFromZero)
                            ' MFD is kept to two decimals, while MF is rounded to a whole number
                            ' away from zero, so 10.5 becomes 11.
                            If isEnsinoRegular Then
                                MF = Math.Round(Utils.CDouble(avaliacaoAluno.MFD), 2, MidpointRounding.AwayFromZero)
                            Else
                                MF = Math.Round(Utils.CDouble(avaliacaoAluno.MF), 0, MidpointRounding.AwayFromZero)
                            End If
                            If IsNumeric(avaliacaoAluno.MT3) Then
                                mt = Math.Round(Utils.CDouble(avaliacaoAluno.MT3), 2, MidpointRounding.AwayFromZero)
                            Else
                                mt = avaliacaoAluno.MT3
                            End If
                            faltT = avaliacaoAluno.FJ3 + avaliacaoAluno.FI3
                            faltIn = avaliacaoAluno.FI3
                    End Select
                    ' When per-term totals are off, the per-term absence counts are replaced by
                    ' the sum over all three terms.
                    If Not dto.totalFaltas Then
                        faltT = avaliacaoAluno.FJ1 + avaliacaoAluno.FJ2 + avaliacaoAluno.FJ3 + avaliacaoAluno.FI1 + avaliacaoAluno.FI2 + avaliacaoAluno.FI3
                        faltIn = avaliacaoAluno.FI1 + avaliacaoAluno.FI2 + avaliacaoAluno.FI3
                    End If
                End If

                ' Absences and MT are always written, even for students whose grade columns are
                ' masked below.
                dicFaltInj($"FI{count}") = faltIn.ToString()
                dicFaltTotal($"FT{count}") = faltT.ToString()
                dicValoresMT($"MT{count}") = mt
                ' Students flagged CEIOuNEE show "--" in every grade column instead of their
                ' values.
                If aluK.Value.CEIOuNEE Then
                    dicValoresPP($"PP{count}") = "--"
                    dicValoresPT($"PT{count}") = "--"
                    dicValoresMAC($"MAC{count}") = "--"
                    dicValoresMF($"MFMFD{count}") = "--"
                Else
                    dicValoresPP($"PP{count}") = PP.ToString()
                    ' A zero PT only shows as "--" in regular-teaching classes; elsewhere 0 is
                    ' printed.
                    dicValoresPT($"PT{count}") = If(PT = 0 AndAlso isEnsinoRegular, "--", PT.ToString())
                    dicValoresMAC($"MAC{count}") = MAC.ToString()
                    dicValoresMF($"MFMFD{count}") = If(MF = 0, "--", MF.ToString())
                End If

            Next

            ' Each numbered dictionary is copied onto the same Nota, filling the PT, PP, MT, MAC,
            ' final-average and absence columns for this student.
            srv.SetValuesOfDictionaryTo(dicValoresPT, not1)
            srv.SetValuesOfDictionaryTo(dicValoresPP, not1)
            srv.SetValuesOfDictionaryTo(dicValoresMT, not1)
            srv.SetValuesOfDictionaryTo(dicValoresMAC, not1)
            srv.SetValuesOfDictionaryTo(dicValoresMF, not1)
            srv.SetValuesOfDictionaryTo(dicFaltTotal, not1)
            srv.SetValuesOfDictionaryTo(dicFaltInj, not1)
            Dim avb = calc.GetAverbamento(aluK.Value.MatriculaId, dto.PK_Turma, dto.Periodo, Nothing)
            ' These two outcomes print their description directly, with no legend note.
            If UiExtensions.IsIn(avb, AverbAngola.AptoParaTransitar, AverbAngola.NaoTransita) Then
                not1.Averbamentos = avb.GetDescription
            Else


                Dim idxColAsterisco = ""
                ' Other codes print a letter from a) to f), and the matching note goes into the
                ' legend. Any other code prints its description and adds no note.
                Select Case avb
                    Case 3
                        not1.Averbamentos = "a)"
                        idxColAsterisco = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"
                    Case 4
                        not1.Averbamentos = "b)"
                        idxColAsterisco = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"
                    Case 5
                        not1.Averbamentos = "c)"
                        idxColAsterisco = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"
                    Case 6
                        not1.Averbamentos = "d)"
                        idxColAsterisco = "d) - Transferido"
                    Case 8
                        not1.Averbamentos = "e)"
                        idxColAsterisco = AverbAngola.ValorNaoCalculadoMedia.GetDescription
                    Case 9
                        not1.Averbamentos = "f)"
                        idxColAsterisco = AverbAngola.ProvasJaRealizadas.GetDescription
                    Case Else
                        not1.Averbamentos = avb.GetDescription
                End Select
                ' Each note is added once, however many students share it; the notes are joined
                ' with "; " into the legend.
                If idxColAsterisco <> "" AndAlso Not leg.Contains(idxColAsterisco) Then
                    leg.Add(idxColAsterisco)
                End If
            End If
            ' Any of these situations replaces the outcome text with a label and the situation
            ' date. Their labels win over the outcome set above.
            If aluK.Value.SituacaoId = 2 Then
                not1.Averbamentos = "Anulou Matricula" & " (" & aluK.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If aluK.Value.SituacaoId = 3 Then
                not1.Averbamentos = "Transferido" & " (" & aluK.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If aluK.Value.SituacaoId = 4 Then
                not1.Averbamentos = "Excluido por Faltas" & " (" & aluK.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If aluK.Value.SituacaoId = 7 Then
                not1.Averbamentos = "Mudou de Turma" & " (" & aluK.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If
            If aluK.Value.SituacaoId = 9 Then
                not1.Averbamentos = "Assistente" & " (" & aluK.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If


            notas.Add(not1)
        Next

        ' The MFD legend replaces this one for regular-teaching classes, matching colMedia.
        Dim legenda = "MAC - Média da Avaliação Continua; PP - Prova do Professor; PT - Prova Trimestral; MT - Média do Trimestre; MF - Média Final; FT - Faltas Totais; FI - Faltas Injustificadas"

        If isEnsinoRegular Then
            legenda = "MAC - Média da Avaliação Continua; PP - Prova do Professor; PT - Prova Trimestral; MT - Média do Trimestre; MFD - Média Final da Disciplina; FT - Faltas Totais; FI - Faltas Injustificadas"

        End If


        ' The page is built from class, school and footer data. The trimester title comes from the
        ' term number, so term 2 gives "2.º Trimestre".
        Dim pag = New Relatorios.Alunos.AN11_2021(Me.NomeReduzidoRelatorio,
                                               dto.MySession.AnoLectivo.Texto,
                                               ts.DaNomeAnoTurma(dto.PK_Turma),
                                               escs.DaNomeEscolaPelaTurma(dto.PK_Turma),
                                               $"{dto.Periodo.ToString}.º Trimestre",
                                               ts.DaDesignacaoTurma(dto.PK_Turma),
                                               legenda, pie.TituloSecretario, pie.Secretario, pie.DT, pie.TituloDocente, pie.NomeOrgaoGestao, pie.OrgaoGestao,
                                               pie.EscondeData, pie.EscondeDiretor, pie.EscondeDT, pie.EscondeSecretario, "", String.Join("; ", leg), strObs, "PAUTA DE AVALIAÇÃO", colMedia)
        ' Rows are added before the header row built from notaEmpty is set, and SetToReport runs
        ' only after both are in place.
        pag.AddRows(notas)
        pag.SetCabecalhoDaTabela(notaEmpty)

        pag.SetToReport()

        ' Queues the page in the chosen format; nothing is published until PrintIt runs.
        AddPage(pag, _Tipo, False)
    End Sub
#End Region

End Class
