' Builds a class assessment sheet, labelled "Pauta C EJ (com faltas)", as a Telerik report button
' declared for the EnsinoBasico3Ciclo level. A click runs Print, which checks that a class is
' selected in the session and opens the pre-print dialog. Imprime then fixes the period to 3,
' captures session data in MyData and runs JoinPages on a background task. JoinPages adds one page
' per selected class through ImprimeMapa031, ImprimeMapa, GetDadoParaRelatorio and GetRelatorio.
' PrintIt then publishes the accumulated pages into the bytes exposed by PDF, using the format
' that Imprime stored in _Tipo and _Extensao.
Imports Relatorios.Alunos
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarDal.DALENSINOBASICO


Public Class AO_27a_2025
  Inherits ButtonTelerik
  Implements IAmReportButton

  ''' <summary>
  ''' Set by Print(send) and read only by PrintIt when it calls Publish; the plain button click
  ''' leaves it True.
  ''' </summary>
  Private _send As Boolean = True
  ''' <summary>
  ''' Filled only by PrintIt once the background task has built the pages; until then PDF returns
  ''' Nothing.
  ''' </summary>
  Private _pdf As Byte()
  ''' <summary>
  ''' Stored by Imprime from the dialog result so that AddPage and Publish, which run later on the
  ''' background task, use the chosen format without the dialog parameters.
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
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
    End Get
  End Property
  Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasico3Ciclo}
    End Get
  End Property
  ''' <summary>
  ''' Lets a caller decide whether the output is sent; the flag takes effect only when PrintIt
  ''' passes it to Publish.
  ''' </summary>
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub
  ''' <summary>
  ''' Every ReportDataNeeded value first gets a False entry so the dictionary has a key for each;
  ''' then only the current class and the class list are requested.
  ''' </summary>
  ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
      For Each tipo As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
        dic(tipo) = False
      Next
      dic(ReportDataNeeded.Turma) = True
      dic(ReportDataNeeded.Turmas) = True
      Return dic
    End Get
  End Property

  Public Sub New()
    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "AO27")
    ButtonToolTip = "Pauta C EJ (com faltas)"
    ' The click runs the parameterless Print below; the public Print(send) overload reaches the
    ' same path after storing the flag.
    SetActionToPrintClick(AddressOf Print)
  End Sub


  Private Sub Print()
    InovarMais.Core.Bus.Publish(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))
    Dim sh = SessionHelper.GetFromSession
    ' A single class or a class list is enough; only when neither is set does the user get a
    ' warning, and no dialog opens.
    If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
      MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
      Exit Sub
    End If
    ' The dialog offers the PrePrint.Opcao.PDF_DOC_Excel choices and, on confirmation, calls
    ' Imprime with the user's selection.
    PrePrint.Open(
      AddressOf Imprime, Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))
  End Sub

#Region "Classes de Dados"

  ''' <summary>
  ''' Holds everything the background task needs, captured from the session before the task starts;
  ''' JoinPages rewrites PK_Turma for each class in turn.
  ''' </summary>
  Protected Class MyData
    Inherits DTOReport

    Public Property Periodo As Integer
    Public Property PKs_Turma As List(Of Integer)
    Public Property PK_Turma As Integer
    Public Property anoLetivo as integer
    ''' <summary>
    ''' Comes from the TotalAulasFaltasPorPeriodo setting: when False, GetDadoParaRelatorio sums
    ''' absences over all three periods, and when True it uses only the third period.
    ''' </summary>
    Public Property totalFaltas As Boolean


    Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer, anoLetivo As Integer, totalFaltas As Boolean)
      Me.totalFaltas = totalFaltas
      PKs_Turma = pksTurma
      PK_Turma = pkTurma
      Me.Periodo = periodo
      Me.anoLetivo = anoLetivo
    End Sub
  End Class

#End Region

#Region "Impressão"

  Private Sub Imprime(param As PrePrintDTO)
    _Tipo = param.Formato
    _Extensao = param.Extensao
    ' The sheet is always for period 3, whatever the dialog returned; this value picks the
    ' period-3 branch for grades, the third entry of the class observations and the averbamento
    ' moment.
    param.Periodo = 3

    Dim sh = SessionHelper.GetFromSession
    ' Session and application values are read here, before JoinPages runs on the background task.
    Dim dados = New MyData(sh.Report.Turmas.Keys.ToList, sh.Report.FK_Turma, param.Periodo, sh.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication.Config.TotalAulasFaltasPorPeriodo)
    Dim ast As New ASyncTask(300, "", Nothing)
    ' JoinPages receives dados and does the work; PrintIt is passed as the step that publishes the
    ' pages once they exist.
    ast.Run(AddressOf JoinPages, dados, AddressOf PrintIt)
  End Sub


  Private Sub JoinPages(param As Object)
    Dim dados = CType(param, MyData)
    ' With several classes selected, one page per class is added in list order; with an empty list
    ' only FK_Turma is printed. The same MyData is reused, so PK_Turma ends holding the last
    ' class.
    If dados.PKs_Turma.Count > 0 Then
      For Each t In dados.PKs_Turma
        dados.PK_Turma = t
        ImprimeMapa031(dados)
      Next
    Else
      ImprimeMapa031(dados)
    End If
  End Sub

  Private Sub PrintIt()
    _pdf = Publish(_send, _Tipo, _Extensao, "", False)
  End Sub

#End Region

#Region "Mapa 031"

  Private Sub ImprimeMapa031(dto As MyData)
    Dim sDisciplinas = (New TurmaServiceNovoLayout).DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True)
    Dim stDisciplinas = sDisciplinas.ToStack
    Dim lDisciplinas = New List(Of DTODisciplinasTurma)
    ' Each abbreviation goes through RemoveEspacosDisciplina before it becomes a header; the
    ' position in lDisciplinas fixes each subject's column number in both the header and the rows.
    For Each e In stDisciplinas
      e.Abreviatura = InovarServices.EnsinoBasico.UtilService.RemoveEspacosDisciplina(e.Abreviatura)
      lDisciplinas.Add(e)
    Next

    ImprimeMapa(lDisciplinas, dto)
  End Sub

  Private Function GetStudentsViewModel(idTurma As Integer, ano as integer, periodo As Integer) As Dictionary(Of Integer, Angola.AlunoAvaliar)
    Dim alunos = (New InovarServices.EnsinoBasico.TurmaService).DaListaAlunosTurma(idTurma)
    Dim config = New Configuracao(1)

    ' The first flag wins: names when OrdenarPautasAlfabeticamente is set, otherwise process
    ' numbers when NumeroNaPautaProcesso is set, otherwise class order numbers. The rows are later
    ' built by enumerating the dictionary returned here.
    If config.OrdenarPautasAlfabeticamente Then
      alunos = (From x In alunos
        Order By x.NomeAluno
        Select x).ToList
    ElseIf config.NumeroNaPautaProcesso Then
      alunos = (From x In alunos
                Order By x.NumeroProcesso
        Select x).ToList
    Else
      alunos = (From x In alunos
        Order By x.NumeroOrdemTurma
        Select x).ToList
    End If

    Dim ret As New Dictionary(Of Integer, Angola.AlunoAvaliar)

    For Each estudante In alunos
      ' Students in AssistenciaFacultativa get no row; any other student is keyed by FK_Aluno, so
      ' a repeated FK_Aluno leaves one entry holding the later data.
      If estudante.FK_SituacaoMatricula <> SituacaoMatricula.AssistenciaFacultativa Then
        ret(estudante.FK_Aluno) = (New Angola.AvaliacaoPorAluno2025).GetAluno(estudante.FK_Aluno, ano, idTurma)
      End If
    Next

    Return ret
  End Function


  Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
    Dim bigData = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)
    ' A class with no eligible students adds no page, so a multi-class run can produce fewer pages
    ' than classes.
    If bigData.Count = 0 Then
      Return
    End If
    Dim d As New Dictionary(Of String, Object)

    ' Keys are numbered from 1, so three subjects give Disc1doCabecalho to Disc3doCabecalho,
    ' matching the numbered MFD1, EXA1 and similar keys used in each row.
    For i As Integer = 1 To lDisciplinas.Count
      d("Disc{0}doCabecalho".FormatWith(i)) = lDisciplinas(i - 1).Abreviatura
    Next

    Dim dUp = New InovarServices.GLOBAL_.UtilService
    Dim cabecalho = New Relatorios.Alunos.AN27_2025.Formula.Nota
    ' The filled Nota becomes the table header that GetRelatorio passes to the report.
    dUp.SetValuesOfDictionaryTo(d, cabecalho)


    ' Filled with footnote texts by GetDadoParaRelatorio and joined with "; " in GetRelatorio.
    Dim legenda = New List(Of String)
    Dim lista = GetDadoParaRelatorio(bigData, lDisciplinas, dto, legenda)
    Dim rel As Telerik.Reporting.Report = GetRelatorio(dto, cabecalho, lista, legenda)
    AddPage(rel, _Tipo, False)
  End Sub

  Private Function GetDadoParaRelatorio(bigData As Dictionary(Of Integer, Angola.AlunoAvaliar), lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData, ByRef legenda As List(Of String)) As List(Of Relatorios.Alunos.AN27_2025.Formula.Nota)
    Dim ret As New List(Of Relatorios.Alunos.AN27_2025.Formula.Nota)
    Dim util As New InovarServices.GLOBAL_.UtilService
    Dim averbamentosAngola As New Angola.CalculoDeAverbamentosAngola
    Dim hash = InovarServices.EnsinoBasico.UtilService.HashProcessosENomesAlunos(bigData.Keys)
    Dim numFaltasInjustificadas As Integer
    Dim numFaltasTotais As Integer

    For Each kk In bigData

      Dim dRel = New Relatorios.Alunos.AN27_2025.Formula.Nota

      ' A student missing from the hash gets process number "0" and an empty name instead of
      ' causing an error.
      Dim tPN = Dictionaries.Try(hash, kk.Key, Tuple.Create(0, ""))

      dRel.Num_Matricula = tPN.Item1.ToString
      dRel.Nome = tPN.Item2

      ' Each dictionary holds one column family for this student, keyed by family plus subject
      ' number (FT2 is the second subject's total absences); all six are copied onto dRel after
      ' the subject loop.
      Dim MFD = New Dictionary(Of String, Object)
      Dim EXAR = New Dictionary(Of String, Object)
      Dim FI = New Dictionary(Of String, Object)
      Dim FT = New Dictionary(Of String, Object)
      Dim EXA = New Dictionary(Of String, Object)
      Dim MF = New Dictionary(Of String, Object)

      For i As Integer = 1 To lDisciplinas.Count
        Dim disciplina = lDisciplinas(i - 1)
        ' Find gives Nothing when the student has no assessment for the subject; the row then
        ' shows empty grades and "0" absences.
        Dim discAval = kk.Value.Disciplinas.Find(Function(x) x.DisciplinaId = disciplina.PK_Disciplina)

        Dim Media As String = ""
        Dim Prova As String = ""
        Dim MFzao As String = ""
        Dim Recurso As String = ""
        ' Reset for each subject so that one subject's absences never carry over into the next.
        numFaltasTotais = 0
        numFaltasInjustificadas = 0

        If Not discAval Is Nothing Then
          Select Case dto.Periodo
            Case 3
              ' The appeal grade is shown only when numeric; anything else prints "-".
              Recurso = If(IsNumeric(discAval.EXAR), discAval.EXAR, "-")
              ' A numeric MFD is rounded to two decimals, e.g. 13.456 prints "13.46"; a
              ' non-numeric MFD passes through unchanged.
              Media = If(IsNumeric(discAval.MFD), Math.Round(CDbl(discAval.MFD), 2, MidpointRounding.AwayFromZero).ToString, discAval.MFD)
              Prova = discAval.EXA
              ' A non-numeric MF (blank, a dash or a word) passes through. Otherwise it is shown as
              ' a whole number, e.g. 13.6 prints "14".
              Dim mfFormatado As String = If(IsNumeric(discAval.MF), CDbl(discAval.MF).ToString("N0"), discAval.MF)
              ' The formatted MF is used only when MT3 is numeric; otherwise the MT3 text itself
              ' fills the column.
              MFzao = If(IsNumeric(discAval.MT3), mfFormatado, discAval.MT3)
              ' Third-period counts: FJ3 = 2 and FI3 = 1 give FT "3" and FI "1".
              numFaltasTotais = discAval.FJ3 + discAval.FI3
              numFaltasInjustificadas = discAval.FI3
          End Select
          ' When totalFaltas is False, the sums over all three periods replace the third-period
          ' counts: FJ 1, 0, 2 and FI 0, 1, 1 give FT 5 and FI 2.
          If dto.totalFaltas = False Then
            numFaltasTotais = discAval.FJ1 + discAval.FJ2 + discAval.FJ3 + discAval.FI1 + discAval.FI2 + discAval.FI3
            numFaltasInjustificadas = discAval.FI1 + discAval.FI2 + discAval.FI3
          End If

        End If
        FI("FI{0}".FormatWith(i)) = numFaltasInjustificadas.ToString
        FT("FT{0}".FormatWith(i)) = numFaltasTotais.ToString
        ' For CEIOuNEE students every column of every subject shows "-", overriding the values
        ' computed above.
        If kk.Value.CEIOuNEE Then
          MFD("MFD{0}".FormatWith(i)) = "-"
          EXA("EXA{0}".FormatWith(i)) = "-"
          EXAR("EXAR{0}".FormatWith(i)) = "-"
          MF("MF{0}".FormatWith(i)) = "-"
          FT("FT{0}".FormatWith(i)) = "-"
          FI("FI{0}".FormatWith(i)) = "-"

        Else
          MFD("MFD{0}".FormatWith(i)) = Media
          EXA("EXA{0}".FormatWith(i)) = Prova
          EXAR("EXAR{0}".FormatWith(i)) = Recurso
          MF("MF{0}".FormatWith(i)) = MFzao
          FT("FT{0}".FormatWith(i)) = numFaltasTotais.ToString
          FI("FI{0}".FormatWith(i)) = numFaltasInjustificadas.ToString
        End If
      Next

      util.SetValuesOfDictionaryTo(MFD, dRel)
      util.SetValuesOfDictionaryTo(EXA, dRel)
      util.SetValuesOfDictionaryTo(FT, dRel)
      util.SetValuesOfDictionaryTo(FI, dRel)
      util.SetValuesOfDictionaryTo(EXAR, dRel)
      util.SetValuesOfDictionaryTo(MF, dRel)
      ' The period value 3 is cast to MomentoAverbamento to pick the moment being queried.
      Dim averbAngola = averbamentosAngola.GetAverbamento(kk.Value.MatriculaId, dto.PK_Turma, CType(dto.Periodo, Angola.MomentoAverbamento), Nothing)
      ' Passa and NAOADMITIDOAEXAME print their enum description directly and add no footnote.
      If CInt(averbAngola).IsIn({CInt(Angola.AverbAngola.Passa), CInt(Angola.AverbAngola.NAOADMITIDOAEXAME)}) Then
        dRel.Averbamentos = Enums.GetDescription(averbAngola)
      Else
        ' Other outcomes print a short letter code, and its explanation goes into legenda; the
        ' Contains check keeps each explanation once per page. PasseAdmitidoAExame and unlisted
        ' outcomes leave meh empty.
        Dim meh = ""
        Select Case averbAngola
          Case Angola.AverbAngola.AprovadoComCurriculoAlternativo
            dRel.Averbamentos = "a)"
            meh = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"
          Case Angola.AverbAngola.FaltaDeAssiduidadePorDoencaProlongada
            dRel.Averbamentos = "b)"
            meh = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"
          Case Angola.AverbAngola.DataDeAdmissaoPosterior
            dRel.Averbamentos = "c)"
            meh = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"
          Case Angola.AverbAngola.Transferido
            dRel.Averbamentos = "d)"
            meh = "d) - Transferido"
          Case Angola.AverbAngola.PasseAdmitidoAExame
            dRel.Averbamentos = "Admitido a Exame"
            meh = ""
          Case Angola.AverbAngola.PerdeuEscolaridade
            dRel.Averbamentos = "e)"
            meh = Enums.GetDescription(Angola.AverbAngola.PerdeuEscolaridade)
          Case Angola.AverbAngola.TransferidoEnsinoParticular
            dRel.Averbamentos = "f)"
            meh = Enums.GetDescription(Angola.AverbAngola.TransferidoEnsinoParticular)
          Case Else
           dRel.Averbamentos = Enums.GetDescription(averbAngola)
        End Select
        If Not legenda.Contains(meh) Then
          legenda.Add(meh)
        End If
      End If
      ' Some SituacaoId values replace the averbamento with a status plus the situation date, e.g.
      ' 3 gives "Transferido (" followed by the date; any footnote added above stays in the
      ' legend.
      If Not kk.Value.SituacaoId = 2 Then

      Else
        dRel.Averbamentos = "Anulou Matricula" & " (" & kk.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
      End If
      If Not kk.Value.SituacaoId = 3 Then

      Else
        dRel.Averbamentos = "Transferido" & " (" & kk.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
      End If
      If Not kk.Value.SituacaoId = 4 Then

      Else
        dRel.Averbamentos = "Excluido por Faltas" & " (" & kk.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
      End If
      If Not kk.Value.SituacaoId = 7 Then

      Else
        dRel.Averbamentos = "Mudou de Turma" & " (" & kk.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
      End If
      If Not kk.Value.SituacaoId = 9 Then

      Else
        dRel.Averbamentos = "Assistente" & " (" & kk.Value.DataSituacao.To_ddmmyyyy_ZeroPadded & ")"
      End If
      ret.Add(dRel)
    Next
    Return ret
  End Function

  Protected Overridable Function GetRelatorio(dto As MyData, cabecalhoRelatorio As Relatorios.Alunos.AN27_2025.Formula.Nota, lista As List(Of Relatorios.Alunos.AN27_2025.Formula.Nota), legenda As List(Of String)) As Telerik.Reporting.Report
    Dim svcEscola = New EscolaService
    Dim svcTurma = New InovarServices.EnsinoBasico.TurmaService
    Dim l = (New TurmaServiceNovoLayout).DaListaObservacoesTurma(dto.PK_Turma)
    ' The list is indexed from zero, so period 3 reads the third entry; it needs at least Periodo
    ' entries.
    Dim observacoesRelatorio = l(dto.Periodo - 1)

    Dim footer = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
    ' Fixed legend for the column abbreviations; the per-student footnotes are passed separately
    ' as the joined legenda.
    Dim legendasComBreaks As String = "MFD - Média Final da Disciplina; EXA - Classificação do Exame; EXAR - Classificação do Exame de Recurso; MF - Média Final; FT - Faltas Totais; FI - Faltas Injustificadas"
    Dim Declerou = False
    ' Declerou is True only for year ids 74, 77 and 80; it is passed as the report's last
    ' argument.
    If Not svcTurma.DaIDAnoPeloIDTurma(dto.PK_Turma).IsIn({74, 77, 80}) Then
    Else
      Declerou = True
    End If
    Dim relAN27 = New Relatorios.Alunos.AN27_2025(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto,
                                             svcTurma.DaNomeAnoTurma(dto.PK_Turma),
                                             svcEscola.DaNomeEscolaPelaTurma(dto.PK_Turma), svcTurma.DaDesignacaoTurma(dto.PK_Turma),
                                             legendasComBreaks, footer.DT, footer.TituloDocente,
                                             footer.NomeOrgaoGestao, footer.EscondeDiretor, footer.EscondeDT, "", String.Join("; ", legenda), observacoesRelatorio, "PAUTA DE AVALIAÇÃO", Declerou)

    ' The report receives the rows and header, is prepared by SetToReport and is returned to
    ' ImprimeMapa, which adds it as a page.
    relAN27.AddRows(lista)
    relAN27.SetCabecalhoDaTabela(cabecalhoRelatorio)
    relAN27.SetToReport()
    Return relAN27
  End Function

#End Region

End Class
