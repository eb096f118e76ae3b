' Builds a per-class final assessment sheet for secondary level and publishes it in the format
' chosen by the user. A click first checks that the session has a class. It then opens an options
' dialog for the period and the output format. Imprime copies session and configuration values
' into a MyData object and runs JoinPages on an ASyncTask, with PrintIt given as the second
' callback. JoinPages calls ImprimeMapa031 once per selected class, and ImprimeMapa adds one
' report page per class. The fields _Tipo and _Extensao are set in Imprime and are read later on
' that same background path.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.Angola
Imports InovarServices.DALDTOs
Imports InovarDal
Imports Relatorios.Alunos.AN16
Imports Relatorios.Alunos.AN16.Formula
Imports Telerik.Reporting
Imports InovarMais.Core
Imports InovarMais.Core.Extensions


Public Class AO_16 : Inherits ButtonTelerik : Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True. Print(send) overrides it for a single run, and PrintIt sets it back to
    ''' True after publishing, so the next click publishes with send again.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until PrintIt stores the result of Publish.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' _Tipo and _Extensao come from the options dialog in Imprime, and both must be set before the
    ''' worker starts. AddPage in ImprimeMapa uses _Tipo, and Publish in PrintIt uses both.
    ''' </summary>
    Private _Tipo As [Shared].DownloadContentType
    Private _Extensao As String

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' Returns the tooltip text set in the constructor.
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Uses the same helper as the constructor, but passes the current ButtonText instead
            ' of the literal code.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Secundario}
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    ''' <summary>
    ''' Each value of ReportDataNeeded starts as False. Only Turma and Turmas are then set to True,
    ''' and these are the two session fields that the click handler checks.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each element As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data.Item(element) = False
            Next
            data(ReportDataNeeded.Turma) = True
            data(ReportDataNeeded.Turmas) = True

            Return data
        End Get
    End Property

    ''' <summary>
    ''' Carries the inputs from the options callback to the background worker. JoinPages overwrites
    ''' PK_Turma on every loop pass, so during printing it holds the class currently being built.
    ''' </summary>
    Private Class MyData : Inherits DTOReport
        Public Property Periodo As Integer
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Property anoLetivo As Integer
        ''' <summary>
        ''' Filled from the TotalAulasFaltasPorPeriodo setting. When it is False, ImprimeMapa
        ''' replaces the chosen period's absence counts with the sum over all three periods.
        ''' </summary>
        Public Property totalFaltas As Boolean

        Sub New(pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer, anoLetivo As Integer, totalFaltas As Boolean)
            Me.totalFaltas = totalFaltas
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.anoLetivo = anoLetivo
        End Sub
    End Class

    Public Sub New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO16")
        ButtonToolTip = "Pauta de avaliação final (CAP, CPE\CE, CF), sem faltas"
        ' Registers the private parameterless Print as the click action. Print(send) reaches the
        ' same method through Me.Print().
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()

        ' The click message is published before validation, so it is sent even when no class is
        ' selected.
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))
        Dim session = SessionHelper.GetFromSession()
        'Se as duas coisas (turma e turmas) estiverem a 0 não temos turmas para imprimir, não continuamos
        If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)

            Exit Sub
        End If


        ' Imprime runs only as the dialog callback, and it receives the chosen period and format
        ' in a PrePrintDTO.
        PrePrint.Open(AddressOf Imprime,
                      Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))
    End Sub

    Private Sub Imprime(param As PrePrintDTO)

        _Tipo = param.Formato
        _Extensao = param.Extensao

        Dim session = SessionHelper.GetFromSession()

        ' The keys of session Turmas become the list of class ids to print. FK_Turma is kept as
        ' the class used when that list is empty.
        Dim mydata As New MyData(session.Report.Turmas.Keys.ToList,
                                 session.Report.FK_Turma,
                                 param.Periodo,
                                 session.AnoLectivo.Inteiro,
                                 ApplicationHelper.GetFromApplication.Config.TotalAulasFaltasPorPeriodo)

        ' JoinPages receives mydata as an Object. PrintIt, passed as the second callback,
        ' publishes the pages that JoinPages added.
        Dim worker = New ASyncTask(300, "", Nothing)
        worker.Run(AddressOf JoinPages, mydata, AddressOf PrintIt)
    End Sub

    Private Sub JoinPages(param As Object)

        Dim dto = DirectCast(param, MyData)

        ' With selected classes {12, 15}, the same dto is reused with PK_Turma set to 12 and then
        ' 15, giving two page sets. With no keys, the single session FK_Turma is printed.
        If dto.PKs_Turma.Count > 0 Then
            For Each idTurma As Integer In dto.PKs_Turma
                dto.PK_Turma = idTurma

                ImprimeMapa031(dto)
            Next
        Else
            ImprimeMapa031(dto)
        End If
    End Sub

    Private Sub PrintIt()
        ' Publish collects the pages added through AddPage. Resetting _send afterwards keeps a
        ' one-off Print(False) from affecting later runs.
        _pdf = Me.Publish(_send, _Tipo, _Extensao, "", False)
        _send = True
    End Sub

    Private Sub ImprimeMapa031(dto As MyData)

        ' The order of this sequence decides the column numbers. The first subject fills Disc1,
        ' CPP1, MAC1 and so on in ImprimeMapa.
        Dim lDisciplinasTurma As Stack(Of DTODisciplinasTurma) = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack

        '#38733 S_REP 514, Retirar espaços das disciplinas com ordem > 1, no cabeçalho do item A avaliar.
        Dim lDisciplinasTurmaNova As New List(Of DTODisciplinasTurma)
        For Each disc In lDisciplinasTurma
            ' Changes the abbreviation on the DTO object itself before adding it to the new list.
            disc.Abreviatura = UtilService.RemoveEspacosDisciplina(disc.Abreviatura)
            lDisciplinasTurmaNova.Add(disc)
        Next

        ImprimeMapa(lDisciplinasTurmaNova, dto)
    End Sub

    ''' <summary>
    ''' Sorting is chosen by configuration. Alphabetical order wins over process number, and class
    ''' order number is the last fallback. Students are inserted in that order, keyed by FK_Aluno,
    ''' so a repeated FK_Aluno replaces the earlier entry. The periodo argument is not used in the
    ''' body.
    ''' </summary>
    Private Function GetStudentsViewModel(idTurma As Integer, ano As Integer, periodo As Integer) As Dictionary(Of Integer, AlunoAvaliar)
        'Get List of DTO Alunos turma
        Dim DTOAlunosTurmas = (New TurmaService()).DaListaAlunosTurma(idTurma)
        Dim config = New DALENSINOBASICO.Configuracao(1)
        If config.OrdenarPautasAlfabeticamente Then
            DTOAlunosTurmas = DTOAlunosTurmas.OrderBy(Function(x) x.NomeAluno).ToList()
        Else
            If config.NumeroNaPautaProcesso Then
                DTOAlunosTurmas = DTOAlunosTurmas.OrderBy(Function(x) x.NumeroProcesso).ToList()
            Else
                DTOAlunosTurmas = DTOAlunosTurmas.OrderBy(Function(x) x.NumeroOrdemTurma).ToList()
            End If
        End If

        'Convert them to AlunoAvaliar view Model
        Dim r As Dictionary(Of Integer, AlunoAvaliar) = New Dictionary(Of Integer, AlunoAvaliar)

        For Each dtoaluno In DTOAlunosTurmas
            ' Students skipped here get no row on the sheet.
            If dtoaluno.FK_SituacaoMatricula <> 9 Then
                'O Aluno Assistente não deve aparecer na pauta
                r(dtoaluno.FK_Aluno) = (New Angola.AvaliacaoPorAluno()).GetAluno(dtoaluno.FK_Aluno, ano, idTurma)

            End If
        Next

        Return r
    End Function

    Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)

        Dim AlunosParaAvaliar As Dictionary(Of Integer, AlunoAvaliar) = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)
        ' A class with no remaining students adds no page, so in a multi-class run it is skipped
        ' without a warning.
        If AlunosParaAvaliar.Count = 0 Then
            Exit Sub
        End If

        Dim escoladal As New GLOBAL_.EscolaService()
        Dim TurmaDal = New TurmaService()
        Dim calculo As New CalculoDeAverbamentosAngola

        ' The observations list is indexed from zero. Period 1 reads element 0 and period 3 reads
        ' element 2.
        Dim observacao As String = (New TurmaServiceNovoLayout).DaListaObservacoesTurma(dto.PK_Turma)(dto.Periodo - 1)

        Dim Assinaturas = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
        Dim lColunas As New Dictionary(Of String, Object)

        ' With three subjects this builds the keys Disc1doCabecalho to Disc3doCabecalho, which are
        ' applied onto the header Nota below.
        For i = 1 To lDisciplinas.Count
            lColunas.Add(String.Format("Disc{0}doCabecalho", i), lDisciplinas.ElementAtOrDefault(i - 1).Abreviatura)
        Next


        Dim utils As New GLOBAL_.UtilService
        Dim cabecalho As New Relatorios.Alunos.AN16.Formula.Nota
        utils.SetValuesOfDictionaryTo(lColunas, cabecalho)

        Dim m_lNotas As New List(Of Relatorios.Alunos.AN16.Formula.Nota)
        Dim averbamentos = New List(Of String)


        ' Maps each student id to a process number and name. At the Try call below, a missing id
        ' falls back to (0, "").
        Dim dicionarioDeProcessos = UtilService.HashProcessosENomesAlunos(AlunosParaAvaliar.Keys)
        For Each student In AlunosParaAvaliar
            Dim nota As New Relatorios.Alunos.AN16.Formula.Nota

            Dim tupleProcessoENOmes = InovarMais.Core.Extensions.Collections.Dictionaries.Try(dicionarioDeProcessos, student.Key, Tuple.Create(0, ""))

            nota.Num_Matricula = tupleProcessoENOmes.Item1
            nota.Nome = tupleProcessoENOmes.Item2

            'Criar um ciclo para recolher as notas

            Dim CPPDict As New Dictionary(Of String, Object)
            Dim rCRn As New Dictionary(Of String, Object)
            Dim CAPn As New Dictionary(Of String, Object)
            Dim CPEn As New Dictionary(Of String, Object)
            Dim CFn As New Dictionary(Of String, Object)

            Dim rFIn As New Dictionary(Of String, Object)
            Dim rFTn As New Dictionary(Of String, Object)
            Dim MACDict As New Dictionary(Of String, Object)

            ' The column suffix i is the subject's position. For example, the second subject
            ' writes CPP2, MAC2, CR2, CAP2, CPE2, CF2, FT2 and FI2.
            For i = 1 To lDisciplinas.Count


                Dim disc = lDisciplinas(i - 1)

                ' When the student has no record for this subject, d is Nothing. The numeric
                ' values then stay 0 and print as "0", and CR, CAP, CPE and CF stay empty, unless
                ' the student is CEI/NEE.
                Dim d = student.Value.Disciplinas.Find(Function(x) x.DisciplinaId = disc.PK_Disciplina)

                Dim CPP As Double
                Dim MAC As Double
                Dim FT As Integer
                Dim FI As Integer
                Dim CR As String = ""
                Dim CAP As String = ""
                Dim CPE As String = ""
                Dim CF As String = ""

                If d IsNot Nothing Then

                    'A nota varia consoante o período
                    Select Case dto.Periodo
                        Case 1
                            ' CPP and MAC are rounded to two decimals away from zero, so 12.125
                            ' becomes 12.13.
                            CPP = Math.Round(Utils.CDouble(d.CPP1), 2, MidpointRounding.AwayFromZero)

                            MAC = Math.Round(Utils.CDouble(d.MAC1), 2, MidpointRounding.AwayFromZero)

                            ' A numeric CT is rounded to four decimals. Any other text, such as a
                            ' letter mark, is copied unchanged.
                            If IsNumeric(d.CT1) Then
                                CR = CStr(Math.Round(CDbl(d.CT1), 4, MidpointRounding.AwayFromZero))
                            Else
                                CR = d.CT1
                            End If

                            FT = d.FJ1 + d.FI1 'En20009 - Faltas cha para JII
                            FI = d.FI1
                        Case 2
                            CPP = Math.Round(Utils.CDouble(d.CPP2), 2, MidpointRounding.AwayFromZero)

                            MAC = Math.Round(Utils.CDouble(d.MAC2), 2, MidpointRounding.AwayFromZero)

                            If IsNumeric(d.CT2) Then
                                CR = CStr(Math.Round(CDbl(d.CT2), 4, MidpointRounding.AwayFromZero))
                            Else
                                CR = d.CT2
                            End If
                            FT = d.FJ2 + d.FI2 'En20009 - Faltas cha para JII
                            FI = d.FI2
                        Case 3
                            CPP = Math.Round(Utils.CDouble(d.CPP3), 2, MidpointRounding.AwayFromZero)

                            MAC = Math.Round(Utils.CDouble(d.MAC3), 2, MidpointRounding.AwayFromZero)

                            If IsNumeric(d.CT3) Then
                                CR = CStr(Math.Round(CDbl(d.CT3), 4, MidpointRounding.AwayFromZero))
                            Else
                                CR = d.CT3
                            End If

                            ' Only the third period fills CAP, CPE and CF. In periods 1 and 2
                            ' these columns stay empty.
                            CAP = CStr(Math.Round(Utils.CDouble(d.CAP3), 2, MidpointRounding.AwayFromZero))
                            CPE = CStr(Math.Round(Utils.CDouble(d.CPE3), 2, MidpointRounding.AwayFromZero))
                            CF = CStr(Math.Round(Utils.CDouble(d.CF3), 2, MidpointRounding.AwayFromZero))
                            ' When CT3 is not numeric, its text replaces the computed CF, so the
                            ' final column shows the same mark as CR.
                            If Not IsNumeric(d.CT3) Then
                                CF = d.CT3
                            End If

                            FT = d.FJ3 + d.FI3 'En20009 - Faltas cha para JII
                            FI = d.FI3
                    End Select
                    ' The totals ignore the chosen period. With FJ of 1, 0, 2 and FI of 0, 3, 1,
                    ' FT becomes 7 and FI becomes 4.
                    If Not dto.totalFaltas Then
                        FT = d.FJ1 + d.FJ2 + d.FJ3 + d.FI1 + d.FI2 + d.FI3
                        FI = d.FI1 + d.FI2 + d.FI3
                    End If
                End If

                ' Absence columns are written before the CEI/NEE check, so they still show numbers
                ' for those students while the grade columns show "-".
                rFIn.Item(String.Format("FI{0}", i)) = FI.ToString
                rFTn.Item(String.Format("FT{0}", i)) = FT.ToString

                'En20009 - Ocultar dados se for Aluno CEI/NEE
                If student.Value.CEIOuNEE Then
                    CPPDict.Item(String.Format("CPP{0}", i)) = "-"
                    MACDict.Item(String.Format("MAC{0}", i)) = "-"
                    CAPn.Item(String.Format("CAP{0}", i)) = "-"
                    CPEn.Item(String.Format("CPE{0}", i)) = "-"
                    CFn.Item(String.Format("CF{0}", i)) = "-"
                    rCRn.Item(String.Format("CR{0}", i)) = "-"
                Else
                    CPPDict.Item(String.Format("CPP{0}", i)) = CPP.ToString()
                    MACDict.Item(String.Format("MAC{0}", i)) = MAC.ToString()
                    CAPn.Item(String.Format("CAP{0}", i)) = CAP
                    CPEn.Item(String.Format("CPE{0}", i)) = CPE
                    CFn.Item(String.Format("CF{0}", i)) = CF
                    rCRn.Item(String.Format("CR{0}", i)) = CR
                End If

            Next

            ' The eight dictionaries use distinct key prefixes, so applying them onto the same
            ' Nota never overwrites one another.
            utils.SetValuesOfDictionaryTo(CPPDict, nota)
            utils.SetValuesOfDictionaryTo(rCRn, nota)
            utils.SetValuesOfDictionaryTo(MACDict, nota)
            utils.SetValuesOfDictionaryTo(rFTn, nota)
            utils.SetValuesOfDictionaryTo(rFIn, nota)
            utils.SetValuesOfDictionaryTo(CAPn, nota)
            utils.SetValuesOfDictionaryTo(CPEn, nota)
            utils.SetValuesOfDictionaryTo(CFn, nota)

            ' The period number is cast directly to MomentoAverbamento, so the period values must
            ' match that enum's values.
            Dim averb As AverbAngola = calculo.GetAverbamento(student.Value.MatriculaId, dto.PK_Turma, CType(dto.Periodo, MomentoAverbamento), Nothing)
            ' Desistiu and TransferidoRetido print their full description with no footnote. The
            ' listed cases print a letter in the cell and add the footnote text only once to
            ' averbamentos, which is later joined with "; " into the report. AdmitidoExame and the
            ' Else case print text without a footnote.
            If averb.IsIn(AverbAngola.Desistiu, AverbAngola.TransferidoRetido) Then
                nota.Averbamentos = averb.GetDescription
            Else
                Dim stravss As String = ""
                Select Case averb
                    Case AverbAngola.CurriculoAlternativo
                        nota.Averbamentos = "a)"
                        stravss = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"
                    Case AverbAngola.FaltasPorDoenca
                        nota.Averbamentos = "b)"
                        stravss = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"
                    Case AverbAngola.InscritoTardiamente
                        nota.Averbamentos = "c)"
                        stravss = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"
                    Case AverbAngola.Transferido
                        nota.Averbamentos = "d)"
                        stravss = "d) - Transferido"
                    Case AverbAngola.AdmitidoExame 'e) Imprimir o Averbamento 7 (sem nota, porque não concorreu) de acordo com o SREA86 (Aluno admitido a exame).
                        nota.Averbamentos = "Admitido a Exame"
                        stravss = ""
                    Case AverbAngola.Dispensa1
                        nota.Averbamentos = "e)"
                        stravss = AverbAngola.Dispensa1.GetDescription
                    Case AverbAngola.Contingencia
                        nota.Averbamentos = "f)"
                        stravss = AverbAngola.Contingencia.GetDescription
                    Case Else
                        nota.Averbamentos = averb.GetDescription
                End Select
                If stravss <> "" AndAlso Not averbamentos.Contains(stravss) Then
                    averbamentos.Add(stravss)
                End If
            End If

            'Agora ver se o aluno esta anulado por faltas

            If student.Value.SituacaoId = 2 Then
                nota.Averbamentos = "Anulou Matricula (" & student.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If

            If student.Value.SituacaoId = 3 Then
                nota.Averbamentos = "Transferido (" & student.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If

            If student.Value.SituacaoId = 4 Then
                nota.Averbamentos = "Excluido por Faltas (" & student.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If

            If student.Value.SituacaoId = 7 Then
                nota.Averbamentos = "Mudou de Turma (" & student.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If

            If student.Value.SituacaoId = 9 Then
                nota.Averbamentos = "Assistente (" & student.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
            End If

            m_lNotas.Add(nota)

        Next

        ' By default the legend and the Prova label refer to CPE. The listed year ids switch both
        ' to CE.
        Dim DIV As String = "CAP - Classificação final atribuída pelo professor; " & "CPE - Classificação da prova escolar; " & "CF - Classificação final; " & "CR - Classificação de recuperação;"
        Dim Prova As String = "CPE"
        Dim idAno = TurmaDal.DaIDAnoPeloIDTurma(dto.PK_Turma)
        If idAno.IsIn(74, 77, 80) Then 'ano 10, 11 e 12
            DIV = "CAP - Classificação final atribuída pelo professor; " & "CE - Classificação do exame; " & "CF - Classificação final; " & "CR - Classificação de recuperação;"
            Prova = "CE"
        End If
        ' The period label is built from the number, so period 2 gives "2.º Trimestre". The
        ' collected footnotes and the class observation are passed in as well.
        Dim m_Report As New Relatorios.Alunos.AN16(Me.NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, TurmaDal.DaNomeAnoTurma(dto.PK_Turma), escoladal.DaNomeEscolaPelaTurma(dto.PK_Turma),
                                 dto.Periodo.ToString + ".º Trimestre",
                                 TurmaDal.DaDesignacaoTurma(dto.PK_Turma),
                                 DIV,
                                 Assinaturas.TituloSecretario,
                                 Assinaturas.Secretario,
                                 Assinaturas.DT,
                                 Assinaturas.TituloDocente,
                                 Assinaturas.NomeOrgaoGestao,
                                 Assinaturas.OrgaoGestao,
                                 Assinaturas.EscondeData,
                                 Assinaturas.EscondeDiretor,
                                 Assinaturas.EscondeDT,
                                 Assinaturas.EscondeSecretario,
                                 "",
                                 String.Join("; ", averbamentos),
                                 observacao,
                                 "PAUTA DE AVALIAÇÃO",
                                 Prova
                                 )

        ' Rows keep the order in which the students were enumerated. The header Nota supplies the
        ' subject abbreviations for the table columns.
        m_Report.AddRows(m_lNotas)
        m_Report.SetCabecalhoDaTabela(cabecalho)

        m_Report.SetToReport()

        ' Each class adds its own page using the chosen format, and the pages accumulate until
        ' PrintIt publishes them together.
        AddPage(m_Report, _Tipo, False)
    End Sub

End Class
