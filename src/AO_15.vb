' Builds an end-of-term assessment sheet for one or more classes, listing each student's MAC, CPP,
' CT and CAP marks and absences for every subject, plus a status note. A click runs Print, which
' checks that a class is selected and opens the pre-print dialog. The chosen options come back to
' Imprime, which stores the output format in fields and starts a background task. That task runs
' JoinPages, which adds one report page per class through ImprimeMapa031 and ImprimeMapa. When the
' task ends, PrintIt publishes every page as a single document in the chosen format. The fields
' _send, _Tipo and _Extensao carry state between the dialog callback and the final publish, so
' Imprime must run before PrintIt.
Imports ICSharpCode.SharpZipLib
Imports Relatorios.Alunos.AN15
Imports Relatorios.Alunos.AN15.Formula
Imports Combos
Imports System.Windows.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports Relatorios.Common
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports Relatorios.Profissional.ML9F1
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports Relatorios.Alunos.Common
Imports Relatorios.Alunos
Imports Relatorios.Profissional
Imports Relatorios.Profissional.Common
Imports Newtonsoft.Json
Imports System.Net.WebSockets
Imports System.IO
Imports System.Net.WebRequestMethods
Imports i9.Services
Imports i9.endpoint.api
Imports InovarServices
Imports InovarServices.Angola
Imports InovarDal

''' <summary>
''' Report button for the secondary-level (Medio) assessment sheet; it exposes the published bytes
''' and its names through IAmReportButton.
''' </summary>
Public Class AO_15
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Send flag passed to Publish; Print(send) sets it for one run and PrintIt sets it back to
    ''' True afterwards.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes from the last publish, which the PDF property returns; it is Nothing until a
    ''' print finishes.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Output format chosen in the pre-print dialog, stored by Imprime and read again when each
    ''' page is added and when the document is published.
    ''' </summary>
    Private _Tipo As InovarMais.Core.Shared.DownloadContentType
    Private _Extensao As String

    ''' <summary>
    ''' Carries the print parameters into the background task; PK_Turma is changed for each class
    ''' while pages are built.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Property Periodo As Integer
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        ''' <summary>
        ''' School year as an integer, taken from the session's AnoLectivo.Inteiro.
        ''' </summary>
        Public Property anoLetivo As Integer
        ''' <summary>
        ''' Comes from the TotalAulasFaltasPorPeriodo setting; when False, ImprimeMapa shows
        ''' absences summed over all three terms instead of the selected term only.
        ''' </summary>
        Public Property totalFaltas As Boolean
        ''' <param name="periodo">Primeiro, segundo ou terceiro Trimestre</param>
        ''' <param name="pksTurma">Lista de Turmas</param>
        Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer, anoLetivo As Integer, totalFaltas As Boolean)
            Me.totalFaltas = totalFaltas
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.anoLetivo = anoLetivo
        End Sub
    End Class

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Medio}
        End Get
    End Property

    ''' <summary>
    ''' Lets a caller control whether the result is sent, then runs the same flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Tells the caller which selections this report needs: every ReportDataNeeded value starts at
    ''' False, and only Turma and Turmas are then switched on.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _List = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _el As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                _List.Item(_el) = False
            Next
            _List.Item(ReportDataNeeded.Turma) = True
            _List.Item(ReportDataNeeded.Turmas) = True
            Return _List
        End Get
    End Property

    ''' <summary>
    ''' Sets the button label and tooltip and connects the click to the parameterless Print.
    ''' </summary>
    Public Sub New()

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO15")
        Me.ButtonToolTip = "Pauta de avaliação final (MAC, CPP, CT, CAP), com faltas"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        ' Publishes the click notification before any check, so it is sent even when the warning
        ' below stops the print.
        Bus.Publish(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))
        Dim _MySession As SessionHelper = SessionHelper.GetFromSession()

        ' Both a single class and a class list are accepted; only when neither is selected does
        ' the user get a warning and the print stop.
        If _MySession.Report.FK_Turma = 0 AndAlso _MySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' Asks the user for the term and for the output format; the dialog then calls Imprime with
        ' those choices.
        PrePrint.Open(AddressOf Imprime, {Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}), Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})})
    End Sub


    ''' <summary>
    ''' Callback from the pre-print dialog; it saves the format for later pages and the publish,
    ''' then moves the work to a background task.
    ''' </summary>
    Private Sub Imprime(param As PrePrintDTO)

        _Tipo = param.Formato
        _Extensao = param.Extensao

        Dim _MySession As SessionHelper = SessionHelper.GetFromSession()

        ' Takes the class keys, the single class, the school year and the absence setting from the
        ' session and application config at this point, so later changes to the session do not
        ' affect this print.
        Dim _myData As MyData = New MyData(_MySession.Report.Turmas.Keys.ToList(), _MySession.Report.FK_Turma, param.Periodo, _MySession.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication().Config.TotalAulasFaltasPorPeriodo)

        Dim _ast = New ASyncTask(300, "", Nothing)
        ' JoinPages runs with _myData as its argument, and PrintIt is the completion step, so
        ' publishing happens only after every page has been added.
        _ast.Run(AddressOf JoinPages, _myData, AddressOf PrintIt)

    End Sub

    ''' <summary>
    ''' When a class list exists it wins over the single FK_Turma. Each class is written into the
    ''' same PK_Turma field before its page is built, so pages follow the list order.
    ''' </summary>
    Private Sub JoinPages(param As Object)
        Dim _myData As MyData = CType(param, MyData)


        If _myData.PKs_Turma.Count > 0 Then
            For Each _PKTurma As Integer In _myData.PKs_Turma
                _myData.PK_Turma = _PKTurma
                ImprimeMapa031(_myData)
            Next
        Else
            ' With no class list, the single class stored in PK_Turma from the session is printed.
            ImprimeMapa031(_myData)
        End If

    End Sub

    Private Sub PrintIt()
        ' Combines the pages added by AddPage into one document, using the format and extension
        ' saved by Imprime.
        _pdf = Publish(_send, _Tipo, _Extensao, "", False)
        _send = True
    End Sub

    ''' <summary>
    ''' Loads the class subjects, including the articulated-teaching ones, and strips spaces from
    ''' their abbreviations before they become column headers.
    ''' </summary>
    Private Sub ImprimeMapa031(dto As MyData)
        Dim _svcTurmaNovoLayout As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim _listaDisciplinas As List(Of DALDTOs.DTODisciplinasTurma) = _svcTurmaNovoLayout.DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True)
        Dim _lDisciplinas = _listaDisciplinas.ToStack() 'usa-se stack para poder devolver a lista à ordem correcta no DaListaDisciplinasTurmaPeriodo

        For Each _disciplinasDto As DALDTOs.DTODisciplinasTurma In _lDisciplinas
            _disciplinasDto.Abreviatura = InovarServices.EnsinoBasico.UtilService.RemoveEspacosDisciplina(_disciplinasDto.Abreviatura)
        Next

        ImprimeMapa(_lDisciplinas, dto)

    End Sub

    ''' <summary>
    ''' Returns the students to list, keyed by student id, in the order chosen by configuration: by
    ''' name, then by process number, or else by class order number.
    ''' </summary>
    Private Function GetStudentsViewModel(idTurma As Integer, ano As Integer, periodo As Integer) As Dictionary(Of Integer, Angola.AlunoAvaliar)

        Dim _svcTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim lista As List(Of DALDTOs.DTOAlunosTurma) = _svcTurma.DaListaAlunosTurma(idTurma)

        ' The order rule is read from configuration record 1 on every call.
        Dim _Configuracao As New DALENSINOBASICO.Configuracao(1)

        If _Configuracao.OrdenarPautasAlfabeticamente Then
            lista = (From x In lista Order By x.NomeAluno).ToList
        ElseIf _Configuracao.NumeroNaPautaProcesso Then
            lista = (From x In lista Order By x.NumeroProcesso).ToList
        Else
            lista = (From x In lista Order By x.NumeroOrdemTurma).ToList
        End If

        Dim retorno As New Dictionary(Of Integer, Angola.AlunoAvaliar)
        For Each _aluno In lista
            ' Students whose enrolment status is 9 are left out of the sheet. A student id that
            ' repeats in the list overwrites the earlier entry.
            If Not _aluno.FK_SituacaoMatricula = 9 Then
                retorno(_aluno.FK_Aluno) = New AvaliacaoPorAluno().GetAluno(_aluno.FK_Aluno, ano, idTurma)
            End If
        Next

        Return retorno

    End Function

    ''' <summary>
    ''' Builds one report page for a class: a header row of subject abbreviations, one row per
    ''' student with marks, absences and a status note, and a legend of note codes.
    ''' </summary>
    Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DALDTOs.DTODisciplinasTurma), dto As MyData)

        Dim studentsViewModel = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)

        ' A class with no listed students adds no page, so a multi-class print skips it quietly.
        If studentsViewModel.Count = 0 Then Exit Sub

        Dim svc As New GLOBAL_.EscolaService
        Dim _svcTurma As New InovarServices.EnsinoBasico.TurmaService

        Dim _svcAverb As New Angola.CalculoDeAverbamentosAngola
        Dim _svcTurmaNovoLayout As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        ' The observation list is indexed from zero by term, so term 1 uses item 0 and term 3 uses
        ' item 2.
        Dim obs_ As String = _svcTurmaNovoLayout.DaListaObservacoesTurma(dto.PK_Turma).Item(dto.Periodo - 1)

        Dim _footerData As DTOReport.FooterDataPautaFrequencia = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

        Dim dic As New Dictionary(Of String, Object)

        '1.Elaboração do cabeçalho, consoante o número de disciplinas:
        For j As Integer = 1 To lDisciplinas.Count
            ' Column j of the header and column j of every student row use the same subject index,
            ' so the j-th subject stays aligned, e.g. Disc2doCabecalho matches CPP2, MAC2, CT2 and
            ' FT2.
            dic.Item("Disc{0}doCabecalho".FormatWith(j)) = lDisciplinas(j - 1).Abreviatura
        Next

        Dim util As New GLOBAL_.UtilService
        Dim notaCabecalho As New Nota
        ' Copies the header dictionary onto a Nota by matching keys to properties; that Nota
        ' becomes the table header.
        util.SetValuesOfDictionaryTo(dic, notaCabecalho)

        Dim listN4 As New List(Of Nota)

        'MEDIAS, AVERBAMENTOS
        Dim Averbamentos As New List(Of String)
        For Each avaliacoes In studentsViewModel

            Dim nota As New Nota

            ' Student number and name come from the student identity record, not from the class
            ' list.
            Dim identAluno As New DALIDENT.IdentAluno(avaliacoes.Key)
            nota.Num_Matricula = identAluno.NumeroProcesso
            nota.Nome = identAluno.Nome

            Dim dicCPP As New Dictionary(Of String, Object)
            Dim dicMAC As New Dictionary(Of String, Object)
            Dim dicCT As New Dictionary(Of String, Object)
            Dim dicnFJustificadas As New Dictionary(Of String, Object)
            Dim dicnFInjustificadas As New Dictionary(Of String, Object)
            Dim dicnFTotais As New Dictionary(Of String, Object)

            '2.Elaboração do listado, consoante o número de disciplinas:
            For j As Integer = 1 To lDisciplinas.Count

                'Declaramos as Variáveis a Utilizar:
                Dim dto_Disciplina As DALDTOs.DTODisciplinasTurma = lDisciplinas(j - 1)
                ' A subject with no assessment for this student leaves avaliacaoDisc as Nothing;
                ' the row then shows 0 for CPP, MAC and absences and blank CT and CAP.
                Dim avaliacaoDisc As Angola.DisciplinaAvaliar = avaliacoes.Value.Disciplinas.Find(Function(x) x.DisciplinaId = dto_Disciplina.PK_Disciplina)

                'Inicializamos a Variável que nos permitirá obter os valores do dictionary à Nota relativo ao aluno clicado:
                Dim finjustificadas As Integer = 0
                Dim ftotais As Integer = 0

                Dim _cpp As Double = 0
                Dim _mac As Double = 0
                Dim _ct As String = ""
                Dim _cap As String = ""

                If Not avaliacaoDisc Is Nothing Then
                    ' Only the fields of the chosen term are read. CPP and MAC are rounded to 2
                    ' decimals away from zero, e.g. 12.345 becomes 12.35.
                    Select Case dto.Periodo
                        Case 1
                            _cpp = Math.Round(Utils.CDouble(avaliacaoDisc.CPP1), 2, MidpointRounding.AwayFromZero)
                            _mac = Math.Round(Utils.CDouble(avaliacaoDisc.MAC1), 2, MidpointRounding.AwayFromZero)
                            ' CT is rounded to 4 decimals only when it is numeric; any other text
                            ' is shown as it stands.
                            If IsNumeric(avaliacaoDisc.CT1) Then
                                _ct = Math.Round(avaliacaoDisc.CT1, 4, MidpointRounding.AwayFromZero)
                            Else
                                _ct = avaliacaoDisc.CT1
                            End If
                            ' Total absences are justified plus unjustified for the term, e.g.
                            ' FJ2=3 and FI2=2 give FT 5 and FI 2.
                            ftotais = avaliacaoDisc.FJ1 + avaliacaoDisc.FI1
                            finjustificadas = avaliacaoDisc.FI1

                        Case 2
                            _cpp = Math.Round(Utils.CDouble(avaliacaoDisc.CPP2), 2, MidpointRounding.AwayFromZero)
                            _mac = Math.Round(Utils.CDouble(avaliacaoDisc.MAC2), 2, MidpointRounding.AwayFromZero)
                            If IsNumeric(avaliacaoDisc.CT2) Then
                                _ct = Math.Round(avaliacaoDisc.CT2, 4, MidpointRounding.AwayFromZero)
                            Else
                                _ct = avaliacaoDisc.CT2
                            End If
                            ftotais = avaliacaoDisc.FJ2 + avaliacaoDisc.FI2
                            finjustificadas = avaliacaoDisc.FI2

                        Case 3
                            _cpp = Math.Round(Utils.CDouble(avaliacaoDisc.CPP3), 2, MidpointRounding.AwayFromZero)
                            _mac = Math.Round(Utils.CDouble(avaliacaoDisc.MAC3), 2, MidpointRounding.AwayFromZero)
                            If IsNumeric(avaliacaoDisc.CT3) Then
                                _ct = Math.Round(avaliacaoDisc.CT3, 4, MidpointRounding.AwayFromZero)
                            Else
                                _ct = avaliacaoDisc.CT3
                            End If
                            ' CAP is filled only for term 3, so in terms 1 and 2 the CAP columns
                            ' stay empty.
                            _cap = Math.Round(Utils.CDouble(avaliacaoDisc.CAP3), 2, MidpointRounding.AwayFromZero)
                            ftotais = avaliacaoDisc.FJ3 + avaliacaoDisc.FI3
                            finjustificadas = avaliacaoDisc.FI3

                    End Select
                    ' When the per-term setting is off, the term values are replaced by sums over
                    ' all three terms, e.g. FI1=1, FI2=2, FI3=0 give FI 3.
                    If dto.totalFaltas = False Then
                        ftotais = avaliacaoDisc.FJ1 + avaliacaoDisc.FJ2 + avaliacaoDisc.FJ3 + avaliacaoDisc.FI1 + avaliacaoDisc.FI2 + avaliacaoDisc.FI3
                        finjustificadas = avaliacaoDisc.FI1 + avaliacaoDisc.FI2 + avaliacaoDisc.FI3
                    End If
                End If

                dicnFInjustificadas("FI{0}".FormatWith(j)) = finjustificadas.ToString
                dicnFTotais("FT{0}".FormatWith(j)) = ftotais.ToString

                dicCT("CT{0}".FormatWith(j)) = _ct

                ' For students flagged CEIOuNEE, CPP, MAC and CAP show a dash, but CT and absences
                ' are still printed.
                If avaliacoes.Value.CEIOuNEE Then
                    dicCPP("CPP{0}".FormatWith(j)) = "-"
                    dicMAC("MAC{0}".FormatWith(j)) = "-"
                    ' CAP keys share the MAC dictionary; their names differ, so they still reach
                    ' the matching Nota properties when copied.
                    dicMAC("CAP{0}".FormatWith(j)) = "-"
                Else
                    dicCPP("CPP{0}".FormatWith(j)) = _cpp.ToString
                    dicMAC("MAC{0}".FormatWith(j)) = _mac.ToString
                    dicMAC("CAP{0}".FormatWith(j)) = _cap.ToString
                End If

            Next

            ' Each dictionary is copied onto the student's Nota by key; as all keys carry distinct
            ' prefixes, the copy order does not change the result.
            util.SetValuesOfDictionaryTo(Of Nota)(dicCPP, nota)
            util.SetValuesOfDictionaryTo(Of Nota)(dicCT, nota)
            util.SetValuesOfDictionaryTo(Of Nota)(dicMAC, nota)

            util.SetValuesOfDictionaryTo(Of Nota)(dicnFTotais, nota)
            util.SetValuesOfDictionaryTo(Of Nota)(dicnFInjustificadas, nota)
            util.SetValuesOfDictionaryTo(Of Nota)(dicnFJustificadas, nota)


            ' The status note is computed for this enrolment, class and term, with the term number
            ' converted straight to the note moment enum.
            Dim averb = _svcAverb.GetAverbamento(avaliacoes.Value.MatriculaId, dto.PK_Turma, CType(dto.Periodo, Angola.MomentoAverbamento), Nothing)

            ' Promotion or retention by CAP is written in full. The other known cases get a letter
            ' code, and that code's legend line is collected for the footer.
            If averb.IsIn({Angola.AverbAngola.PROMOVIDO_CAP, Angola.AverbAngola.RETIDO_CAP}) Then
                nota.Averbamentos = averb.GetDescription
            Else

                Dim desc As String = ""

                Select Case averb
                    Case Angola.AverbAngola.NEE_ADAPTACOES_CURRICULARES
                        nota.Averbamentos = "a)"
                        desc = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"

                    Case Angola.AverbAngola.DOENCA_PROLONGADA
                        nota.Averbamentos = "b)"
                        desc = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"

                    Case Angola.AverbAngola.ADMISSAO_FORA_DA_DATA
                        nota.Averbamentos = "c)"
                        desc = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"

                    Case Angola.AverbAngola.TRANSFERIDO
                        nota.Averbamentos = "d)"
                        desc = "d) - Transferido"

                    Case Angola.AverbAngola.ANULOU_MATRICULA
                        ' Cancelled enrolment is written in full and adds no legend line.
                        nota.Averbamentos = Angola.AverbAngola.ANULOU_MATRICULA.GetDescription

                    Case Angola.AverbAngola.IMPOSSIBILIDADE_CIENTIFICA
                        nota.Averbamentos = "e)"
                        desc = Angola.AverbAngola.IMPOSSIBILIDADE_CIENTIFICA.GetDescription

                    Case Angola.AverbAngola.OUTROS_MOTIVOS_PONDERAVEIS
                        nota.Averbamentos = "f)"
                        desc = Angola.AverbAngola.OUTROS_MOTIVOS_PONDERAVEIS.GetDescription

                    Case Else
                        nota.Averbamentos = averb.GetDescription

                End Select

                ' Each legend line is added only once per page, however many students share the
                ' code.
                If desc <> "" AndAlso Not Averbamentos.Contains(desc) Then
                    Averbamentos.Add(desc)
                End If

            End If

            ' A student's enrolment situation overrides any note set above, writing the situation
            ' and its date, e.g. situation 3 gives "Transferido (" with the date in dd/mm/yyyy
            ' form.
            If avaliacoes.Value.SituacaoId = 2 Then nota.Averbamentos = "Anulou Matricula (" & avaliacoes.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            If avaliacoes.Value.SituacaoId = 3 Then nota.Averbamentos = "Transferido (" & avaliacoes.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            If avaliacoes.Value.SituacaoId = 4 Then nota.Averbamentos = "Excluido por Faltas (" & avaliacoes.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            If avaliacoes.Value.SituacaoId = 7 Then nota.Averbamentos = "Mudou de Turma (" & avaliacoes.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            If avaliacoes.Value.SituacaoId = 9 Then nota.Averbamentos = "Assistente (" & avaliacoes.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"

            listN4.Add(nota)
        Next

        ' The term label is built from the number, e.g. term 2 gives "2.º Trimestre".
        Dim _NTrimestre As String = dto.Periodo.ToString & ".º Trimestre"
        ' Header data comes from the class and school services and footer data from the class
        ' footer settings; the collected legend lines are joined with "; ".
        Dim rep As New AN15(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, _svcTurma.DaNomeAnoTurma(dto.PK_Turma), svc.DaNomeEscolaPelaTurma(dto.PK_Turma), _NTrimestre, _svcTurma.DaDesignacaoTurma(dto.PK_Turma), "MAC - Média da avaliação contínua; CPP - Classificação da prova do professor; CT - Classificação do trimestre; CAP - Classificação final atribuída pelo professor; FT - Faltas totais; FI - Faltas injustificadas", _footerData.TituloSecretario, _footerData.Secretario, _footerData.DT, _footerData.TituloDocente, _footerData.NomeOrgaoGestao, _footerData.OrgaoGestao, _footerData.EscondeData, _footerData.EscondeDiretor, _footerData.EscondeDT, _footerData.EscondeSecretario, "", String.Join("; ", Averbamentos), obs_, "PAUTA DE AVALIAÇÃO")

        rep.AddRows(listN4)
        rep.SetCabecalhoDaTabela(notaCabecalho)

        rep.SetToReport()

        ' Adds the finished page to the pending document; nothing is published until PrintIt runs
        ' after all classes.
        AddPage(rep, _Tipo, False)

    End Sub

End Class
