' Builds the trimester assessment sheet (MAC, PT, MT, final average and absences) for one or more
' classes as a report button. Print checks that a class is selected and opens a pre-print dialog
' for the period and output format. Imprime stores the format in fields and starts an async task
' that runs JoinPages, with PrintIt named as the second callback. JoinPages adds one page per
' class through ImprimeMapa031 and ImprimeMapa. PrintIt publishes the pages into _pdf, which the
' PDF property exposes.
Imports System.Linq
Imports InovarDal.DALENSINOBASICO
Imports InovarServices.EnsinoBasico
Imports InovarServices.Angola
Imports InovarServices.DALDTOs
Imports Telerik.Reporting
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarServices.GLOBAL_
Imports EnsinoBasico.PrePrint
Imports <xmlns:m="http://www.telerik.com/reporting">
Imports Relatorios.Alunos.AN11_2025
Imports Relatorios.Alunos.AN11_2025.Formula

Public Class AO_11_2025
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' Set by Imprime and read by ImprimeMapa (AddPage) and PrintIt (Publish), so Imprime must run
    ''' before either of them.
    ''' </summary>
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
            Return {NivelEnsino.Pre_Escolar}
        End Get
    End Property

    ''' <summary>
    ''' Starts True; the Print(send) overload overwrites it before a print and PrintIt resets it to
    ''' True.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by Publish in PrintIt; stays Nothing until a print has completed.
    ''' </summary>
    Dim _pdf As Byte()
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False and only Turma and Turmas are switched on, so a
    ''' new enum member is reported as not needed.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(val) = False
            Next

            d(ReportDataNeeded.Turma) = True

            d(ReportDataNeeded.Turmas) = True

            Return d
        End Get
    End Property


    Public Sub New()

        ' The button text is built from the class's ToString and the fixed code "AO11";
        ' NomeReduzidoRelatorio builds the same kind of name from the current ButtonText.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "AO11")
        ButtonToolTip = "Pauta de avaliação trimestral (MAC, PT, MT), com faltas"
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    Private Sub Print()
        'WebNotification
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))
        Dim myInstance = SessionHelper.GetFromSession()

        ' Goes on when either a single class id is set or the multi-class dictionary has entries;
        ' with neither, a warning is shown and nothing is opened.
        If Not (myInstance.Report.FK_Turma <> 0 OrElse myInstance.Report.Turmas.Count <> 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' The dialog asks for the period and the PDF/DOC/Excel format, then calls Imprime with the
        ' choices.
        PrePrint.Open(AddressOf Imprime, Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}), Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))
    End Sub


    Private Sub Imprime(param As PrePrintDTO)
        _Tipo = param.Formato
        _Extensao = param.Extensao
        Dim myInstance = SessionHelper.GetFromSession()
        ' Both the multi-class keys and the single FK_Turma go into the DTO; JoinPages prefers the
        ' list when it is not empty.
        Dim dto As New MyData(myInstance.Report.Turmas.Keys.ToList(), myInstance.Report.FK_Turma, param.Periodo, myInstance.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication().Config.TotalAulasFaltasPorPeriodo)

        Dim at As New ASyncTask(300, "", Nothing)
        ' JoinPages gets the DTO as its Object argument, which is why it casts it back to MyData.
        at.Run(AddressOf JoinPages, dto, AddressOf PrintIt)

    End Sub

    Private Sub JoinPages(param As Object)
        Dim dto = DirectCast(param, MyData)


        '---------Decidi nao imprimir todas as pautas mas por turma, pois se imprimir todas dá erro por conta do tamanho do ficheiro or memory requirements-------
        If dto.PKs_Turma.Count > 0 Then
            For Each _pkTurma In dto.PKs_Turma
                ' Reuses one DTO and overwrites PK_Turma for each class, so ImprimeMapa031 must
                ' read PK_Turma before the next iteration changes it.
                dto.PK_Turma = _pkTurma

                ImprimeMapa031(dto)
            Next
        Else

            ImprimeMapa031(dto)
        End If
    End Sub


    Private Sub PrintIt()
        ' _send is True when the button is clicked and only the IAmReportButton.Print(send) path
        ' changes it; it is set back after use, so a later click sends again.
        _pdf = Publish(_send, _Tipo, _Extensao, "", False)
        _send = True
    End Sub

    Private Sub ImprimeMapa031(ByVal dto As MyData)

        'Lista de Disciplinas
        Dim lDisciplinas As Stack(Of DTODisciplinasTurma) = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack()

        ' Strips the spaces from each subject abbreviation before it becomes a column header.
        For Each disciplinaTurma As DTODisciplinasTurma In lDisciplinas
            'Remover espaços da abreviatura das disciplinas que estrão a ocupar um lugarna pauta
            disciplinaTurma.Abreviatura = InovarServices.EnsinoBasico.UtilService.RemoveEspacosDisciplina(disciplinaTurma.Abreviatura)
        Next

        ImprimeMapa(lDisciplinas, dto)
    End Sub


    ''' <summary>
    ''' Returns the students in the configured order: alphabetical first, then process number, else
    ''' class order number. Each is keyed by student id and holds the AvaliacaoPorAluno2025 data.
    ''' The periodo argument is not used inside.
    ''' </summary>
    Private Function GetStudentsViewModel(idTurma As Integer, ano As Integer, periodo As Integer) As Dictionary(Of Integer, AlunoAvaliar)

        Dim ser = New InovarServices.EnsinoBasico.TurmaService()
        Dim alunos = ser.DaListaAlunosTurma(idTurma)

        'Se configuração estiver activa
        Dim cDal = New Configuracao(1)
        If cDal.OrdenarPautasAlfabeticamente Then
            alunos = alunos.OrderBy(Function(x) x.NomeAluno).ToList
        ElseIf cDal.NumeroNaPautaProcesso Then
            'Se configuração estiver definida para ordenar Pautas por Numero de Processo  
            alunos = alunos.OrderBy(Function(x) x.NumeroProcesso).ToList
        Else
            alunos = alunos.OrderBy(Function(x) x.NumeroOrdemTurma).ToList
        End If

        ' A Dictionary keeps the order in which its keys were added, provided nothing is removed,
        ' so ImprimeMapa gets the rows in the sort order chosen above.
        Dim avaliacoes = New Dictionary(Of Integer, AlunoAvaliar)
        For Each aluno In alunos
            ' Students whose FK_SituacaoMatricula is 9 get no entry, so they get no row on the
            ' sheet.
            If aluno.FK_SituacaoMatricula <> 9 Then avaliacoes(aluno.FK_Aluno) = New AvaliacaoPorAluno2025().GetAluno(aluno.FK_Aluno, ano, idTurma)
        Next

        Return avaliacoes

    End Function

    ''' <summary>
    ''' Builds one page for one class: the column headers from the subject abbreviations, then one
    ''' Nota row per student with per-subject values, averbamento marks and footnotes, and then
    ''' passes these to the AN11_2025 report and adds it as a page.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal lDisciplinas As IEnumerable(Of DTODisciplinasTurma), ByVal dto As MyData)

        'Obter dados dos alunos - mini modelo (AvaliacaoAluno)
        Dim alunos = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)

        'Se não houver nenhum aluno, aborta o processo
        If alunos.Count = 0 Then Exit Sub

        Dim eSer As New EscolaService()
        Dim tSer As New InovarServices.EnsinoBasico.TurmaService
        Dim tSerNovo As New TurmaServiceNovoLayout()
        Dim alAve As New CalculoDeAverbamentosAngola()

        'Carrega texto de observacoes para o Periodo 
        Dim sObservacoes = tSerNovo.DaListaObservacoesTurma(dto.PK_Turma)(dto.Periodo - 1)

        'Obtem Footer Data da Pauta de Frequência ja que em Angola esta mesma informação está em todos os mapas
        Dim pDtoFooter As DTOReport.FooterDataPautaFrequencia = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

        'Criar Objecto de Dados do Cabeçalho das colunas para JOptions
        'Por omissão deve ficar prenchido o cabeçalho das colunas (labels)
        'O cabeçalho deve ser distinto do objecto de dados que suporta os resultados deste mapa
        Dim oCabecalhoTabelaDadosDisciplinas As New Dictionary(Of String, Object)

        'Cabeçalho das colunas com Disciplinas da Turma
        For i = 1 To lDisciplinas.Count
            ' For the third subject the key is "Disc3doCabecalho".
            Dim key = "Disc" + i.ToString + "doCabecalho"
            'O índice é base 0 por isso o ".ElementAt(i-1)".
            oCabecalhoTabelaDadosDisciplinas(key) = lDisciplinas.ElementAt(i - 1).Abreviatura
        Next

        'Over ventil of Values from Dictionary to ReportTrimestre item
        Dim _util As New InovarServices.GLOBAL_.UtilService()
        Dim r As New Nota()
        ' The header values go onto a separate Nota, r, which is passed through
        ' SetCabecalhoDaTabela and is never added to the student rows.
        _util.SetValuesOfDictionaryTo(Of Nota)(oCabecalhoTabelaDadosDisciplinas, r)
        Dim isAnoJucZiconha As Boolean = New InovarDal.DALENSINOBASICO.Turma(dto.PK_Turma).Fk_Ano.IsIn(74, 77, 80)
        ' The fixed year ids in the test above pick the label "MFD" instead of "MF". They also
        ' change how PT and the final average are read and shown below.
        Dim nomeMedia As String = If(isAnoJucZiconha, "MFD", "MF")

        'Obter Dados dos alunos 
        Dim aNotas As New List(Of Nota)
        ' Collects the footnote texts for the averbamento letters, once each, joined with "; " for
        ' the report.
        Dim tSub = New List(Of String)
        For Each pair As KeyValuePair(Of Integer, AlunoAvaliar) In alunos
            Dim irn = New Nota()
            Dim ipk = New IdentAluno(pair.Key)
            irn.Num_Matricula = ipk.NumeroProcesso
            irn.Nome = ipk.Nome

            Dim dPT As New Dictionary(Of String, Object)
            Dim dMAC = New Dictionary(Of String, Object)
            Dim dMFMFD As New Dictionary(Of String, Object)
            Dim dPercentuais = New Dictionary(Of String, Object)
            Dim dMT = New Dictionary(Of String, Object)
            Dim dFT = New Dictionary(Of String, Object)
            Dim dFI = New Dictionary(Of String, Object)

            For i = 1 To lDisciplinas.Count
                Dim disciplina = lDisciplinas.ElementAt(i - 1)
                ' A subject with no entry for this student leaves every number at zero and MTri
                ' empty.
                Dim disc = pair.Value.Disciplinas.Find(Function(x) x.DisciplinaId = disciplina.PK_Disciplina)

                Dim MTri = ""
                Dim PT As Double = 0
                Dim MAC As Double = 0
                Dim MFMFD As Double = 0
                Dim FT As Integer = 0
                Dim FI As Integer = 0
                If disc IsNot Nothing Then
                    ' Only period 3 reads a final average; in periods 1 and 2 MFMFD stays 0 and is
                    ' shown as "--".
                    Select Case dto.Periodo
                        Case 1
                            PT = Utils.CDouble(disc.PT1).Arredondar(2)
                            MAC = Utils.CDouble(disc.MAC1).Arredondar(2)
                            If IsNumeric(disc.MT1) Then
                                ' MT is kept as text; a non-numeric MT, such as a status word, is
                                ' shown unchanged, while a number is rounded to 2 decimals.
                                MTri = Utils.CDouble(disc.MT1).Arredondar(2)
                            Else
                                MTri = disc.MT1
                            End If
                            FT = disc.FJ1 + disc.FI1
                            FI = disc.FI1
                        Case 2
                            PT = Utils.CDouble(disc.PT2).Arredondar(2)
                            MAC = Utils.CDouble(disc.MAC2).Arredondar(2)
                            If IsNumeric(disc.MT2) Then
                                MTri = Utils.CDouble(disc.MT2).Arredondar(2)
                            Else
                                MTri = disc.MT2
                            End If
                            FT = disc.FJ2 + disc.FI2
                            FI = disc.FI2
                        Case 3
                            ' In period 3, PT is not read for the special years, so it stays 0 and
                            ' is later shown as "--".
                            If Not isAnoJucZiconha Then PT = Utils.CDouble(disc.PT3).Arredondar(2)
                            MAC = Utils.CDouble(disc.MAC3).Arredondar(2)
                            If isAnoJucZiconha Then
                                MFMFD = Utils.CDouble(disc.MFD).Arredondar(2)
                            Else
                                ' MFD keeps 2 decimals while MF is rounded to a whole number.
                                MFMFD = Utils.CDouble(disc.MF).Arredondar(0)
                            End If
                            If IsNumeric(disc.MT3) Then
                                MTri = Utils.CDouble(disc.MT3).Arredondar(2)
                            Else
                                MTri = disc.MT3
                            End If
                            FT = disc.FJ3 + disc.FI3
                            FI = disc.FI3
                    End Select
                    ' When totalFaltas is False, absences cover all three periods, not just the
                    ' one chosen. Example: FJ1=2, FI1=1, FJ2=0, FI2=3, FJ3=FI3=0 in period 2 gives
                    ' FT=3, FI=3 when True and FT=6, FI=4 when False.
                    If Not dto.totalFaltas Then
                        FT = disc.FJ1 + disc.FJ2 + disc.FJ3 + disc.FI1 + disc.FI2 + disc.FI3
                        FI = disc.FI1 + disc.FI2 + disc.FI3
                    End If
                End If
                ' Keys are numbered by column position, so subject i always fills FI i, FT i, MT i
                ' and so on.
                dFI("FI" + i.ToString) = FI.ToString()
                dFT("FT" + i.ToString) = FT.ToString()
                dMT("MT" + i.ToString) = MTri
                ' CEIOuNEE students show "--" for PT, MAC and the final average, but their MT and
                ' absences are still printed.
                If pair.Value.CEIOuNEE Then
                    dPT("PT" + i.ToString) = "--"
                    dMAC("MAC" + i.ToString) = "--"
                    dMFMFD("MFMFD" + i.ToString) = "--"
                Else
                    ' A zero PT is hidden only for the special years; in other years it prints as
                    ' 0. A zero final average always prints as "--".
                    dPT("PT" + i.ToString) = If(PT = 0 AndAlso isAnoJucZiconha, "--", PT.ToString)
                    dMAC("MAC" + i.ToString) = MAC.ToString
                    dMFMFD("MFMFD" + i.ToString) = If(MFMFD = 0, "--", MFMFD.ToString)
                End If

            Next

            _util.SetValuesOfDictionaryTo(Of Nota)(dPT, irn)
            ' dPercentuais is never filled in this method, so this call passes an empty
            ' dictionary.
            _util.SetValuesOfDictionaryTo(Of Nota)(dPercentuais, irn)
            _util.SetValuesOfDictionaryTo(Of Nota)(dMT, irn)
            _util.SetValuesOfDictionaryTo(Of Nota)(dMAC, irn)
            _util.SetValuesOfDictionaryTo(Of Nota)(dMFMFD, irn)
            _util.SetValuesOfDictionaryTo(Of Nota)(dFT, irn)
            _util.SetValuesOfDictionaryTo(Of Nota)(dFI, irn)

            ' The period number is cast straight to MomentoAverbamento, so the period and enum
            ' values must line up.
            Dim av As AverbAngola = alAve.GetAverbamento(pair.Value.MatriculaId, dto.PK_Turma, CType(dto.Periodo, MomentoAverbamento), Nothing)

            ' These two averbamentos print their full description in the row and add no footnote.
            If av.IsIn(AverbAngola.ExcluidoApuramento, AverbAngola.TransferenciaNestaTurma) Then
                irn.Averbamentos = av.GetDescription
            Else
                Dim sNotasAverb As String = ""
                Select Case av
                Case AverbAngola.TurmaCurriculoAlternativo
                    irn.Averbamentos = "a)"
                    sNotasAverb = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"
                Case AverbAngola.FaltasInviabilizaramAvaliacaoSunativa
                    irn.Averbamentos = "b)"
                    sNotasAverb = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"
                Case AverbAngola.AluNCAoAdmNAvaSum
                    irn.Averbamentos = "c)"
                    sNotasAverb = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"
                Case AverbAngola.TRANSFERIDO
                    irn.Averbamentos = "d)"
                    sNotasAverb = "d) - Transferido"
                Case AverbAngola.ANTECIPACAADOS
                    irn.Averbamentos = "e)"
                    sNotasAverb = AverbAngola.ANTECIPACAADOS.GetDescription
                Case AverbAngola.SemAptidaoFisica
                    irn.Averbamentos = "f)"
                    sNotasAverb = AverbAngola.SemAptidaoFisica.GetDescription
                Case Else
                    ' Other averbamentos print their description in the row and add no footnote.
                    irn.Averbamentos = CType(av, AverbAngola).GetDescription
                End Select

                ' Each footnote text is added once even when many students share the same letter.
                If sNotasAverb <> "" AndAlso Not tSub.Contains(sNotasAverb) Then
                    tSub.Add(sNotasAverb)
                End If
            End If


            ' A situation id of 2, 3, 4, 7 or 9 replaces any averbamento text with a fixed label
            ' and the situation date; the footnote collected above stays.
            If pair.Value.SituacaoId = 2 Then
                irn.Averbamentos = "Anulou Matricula (" + pair.Value.DataSituacao.To_ddmmyyyy_ZeroPadded + ")"
            End If

            If pair.Value.SituacaoId = 3 Then
                irn.Averbamentos = "Transferido (" + pair.Value.DataSituacao.To_ddmmyyyy_ZeroPadded + ")"
            End If

            If pair.Value.SituacaoId = 4 Then
                irn.Averbamentos = "Excluido por Faltas (" + pair.Value.DataSituacao.To_ddmmyyyy_ZeroPadded + ")"
            End If

            If pair.Value.SituacaoId = 7 Then
                irn.Averbamentos = "Mudou de Turma (" + pair.Value.DataSituacao.To_ddmmyyyy_ZeroPadded + ")"
            End If

            If pair.Value.SituacaoId = 9 Then
                irn.Averbamentos = "Assistente (" + pair.Value.DataSituacao.To_ddmmyyyy_ZeroPadded + ")"
            End If

            aNotas.Add(irn)
        Next

        ' The legend names the columns; only the final-average label differs for the special
        ' years, matching nomeMedia.
        Dim leg As String = "MAC - Média da Avaliação Continua; PT - Prova Trimestral; MT - Média do Trimestre; MF - Média Final; FT - Faltas Totais; FI - Faltas Injustificadas"
        If isAnoJucZiconha Then leg = "MAC - Média da Avaliação Continua; PT - Prova Trimestral; MT - Média do Trimestre; MFD - Média Final da Disciplina; FT - Faltas Totais; FI - Faltas Injustificadas"

        ' Header text, footer data, collected footnotes, observations and the average label go to
        ' the report constructor; the rows and column headers follow in AddRows and
        ' SetCabecalhoDaTabela.
        Dim rb As New Relatorios.Alunos.AN11_2025(NomeReduzidoRelatorio _
                           , dto.MySession.AnoLectivo.Texto _
                           , tSer.DaNomeAnoTurma(dto.PK_Turma) _
                           , eSer.DaNomeEscolaPelaTurma(dto.PK_Turma) _
                           , String.Concat(dto.Periodo.ToString(), ".º Trimestre") _
                           , tSer.DaDesignacaoTurma(dto.PK_Turma) _
                           , leg _
                           , pDtoFooter.TituloSecretario _
                           , pDtoFooter.Secretario _
                           , pDtoFooter.DT _
                           , pDtoFooter.TituloDocente _
                           , pDtoFooter.NomeOrgaoGestao _
                           , pDtoFooter.OrgaoGestao _
                           , pDtoFooter.EscondeData _
                           , pDtoFooter.EscondeDiretor _
                           , pDtoFooter.EscondeDT _
                           , pDtoFooter.EscondeSecretario _
                           , "" _
                           , String.Join("; ", tSub) _
                           , sObservacoes _
                           , "PAUTA DE AVALIAÇÃO" _
                           , nomeMedia _
                           )
        rb.AddRows(aNotas)
        rb.SetCabecalhoDaTabela(r)
        ' SetToReport is called after rows and headers are set, and before AddPage.
        rb.SetToReport()

        ' Adds this class's page to the output that PrintIt later publishes.
        AddPage(rb, _Tipo, False)

    End Sub


    ''' <summary>
    ''' Carries the run's parameters from Imprime into the async task. PK_Turma is changed by
    ''' JoinPages for each class, so it is the current class and not a fixed value.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Property Periodo As Integer
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Property anoLetivo As Integer
        ''' <summary>
        ''' Comes from the application setting TotalAulasFaltasPorPeriodo; True means absences for
        ''' the chosen period only, False means all three periods.
        ''' </summary>
        Public Property totalFaltas As Boolean
        Public Sub New(ByVal pksTurma As List(Of Integer), pkTurma As Integer, ByVal periodo As Integer, anoLetivo As Integer, totalFaltas As Boolean)
            Me.totalFaltas = totalFaltas
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.anoLetivo = anoLetivo

        End Sub


    End Class

End Class
