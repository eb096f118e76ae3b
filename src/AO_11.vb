' Builds a secondary-level evaluation sheet for one class, or for each of several selected
' classes, with CPP, MAC and CT marks and absence counts for one chosen term. A menu call to
' Print(send) or a button click reaches Print, which checks that a class is selected and opens the
' pre-print dialog. Imprime then stores the chosen format and runs JoinPages on an ASyncTask, with
' PrintIt as the follow-up step. JoinPages calls ImprimeMapa031 once per class, and ImprimeMapa
' adds one AN11 page per class. PrintIt publishes the pages and keeps the bytes in _pdf; _send,
' _Tipo and _Extensao must be set before that task runs.
Imports InovarServices.DALDTOs
Imports Relatorios.Alunos.AN11.Formula
Imports Utils = Gizmox.WebGUI.Common.Resources.Utils
Public Class AO_11 : Inherits ButtonTelerik
  Implements IAmReportButton

#Region "Access to BTN type from Menu"

  ''' <summary>
  ''' Passed to Publish in PrintIt; Print(send) overwrites it and PrintFromButton resets it to True,
  ''' so a menu call with False does not carry over to a later button click.
  ''' </summary>
  Private _send As Boolean = True

#End Region

  ''' <summary>
  ''' Menu entry point: records the send flag and then follows the same path as a button click.
  ''' </summary>
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub

  ''' <summary>
  ''' Filled only by PrintIt once the async task finishes, so reading PDF before then returns the
  ''' previous result or Nothing.
  ''' </summary>
  Private _pdf As Byte()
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
      ' Also used as the title passed to the AN11 report in ImprimeMapa.
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), Me.ButtonText)
    End Get
  End Property

  ''' <summary>
  ''' Set in Imprime from the dialog choices and read later by AddPage and PrintIt on the async
  ''' path, so they hold the format of the most recent print request.
  ''' </summary>
  Private _Tipo As InovarMais.Core.[Shared].DownloadContentType
  Private _Extensao As String

  Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
    End Get
  End Property

  Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      ' A new dictionary is built on each read: every ReportDataNeeded value starts False, and
      ' then only the single-class and multi-class selections are marked as needed.
      Dim retorno = New Dictionary(Of ReportDataNeeded, Boolean)
      For Each d As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
        retorno(d) = False
      Next
      retorno(ReportDataNeeded.Turma) = True
      retorno(ReportDataNeeded.Turmas) = True
      Return retorno
    End Get
  End Property

  Public Sub New()
    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO11")
    ButtonToolTip = "Pauta de avaliação trimestral (MAC, CPP, CT), com faltas"
    SetActionToPrintClick(AddressOf PrintFromButton)
  End Sub

  ''' <summary>
  ''' Resets _send so that button prints always ask Publish to send.
  ''' </summary>
  Private Sub PrintFromButton()
    _send = True
    Print()
  End Sub

  Private Sub Print()
    Bus.Publish(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))
    Dim session = SessionHelper.GetFromSession
    ' Printing needs either a single class (FK_Turma not 0) or at least one entry in Turmas; only
    ' when both are missing does the user get a warning.
    If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
      MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
    Else
      ' The dialog asks for the term and the output format, then calls Imprime with the user's
      ' choices.
      PrePrint.Open(AddressOf Imprime, Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}), Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))
    End If


  End Sub

  Private Sub Imprime(param As PrePrintDTO)
    _Tipo = param.Formato
    _Extensao = param.Extensao
    Dim session = SessionHelper.GetFromSession
    ' Captures the selection when the dialog closes: the keys of Turmas, the single class, the
    ' term, the numeric school year and the configuration flag that decides how absences are
    ' counted.
    Dim model = New MyData(session.Report.Turmas.Keys.ToList, session.Report.FK_Turma, param.Periodo,
                           session.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication.Config.TotalAulasFaltasPorPeriodo)
    ' JoinPages runs with the model first, and PrintIt runs afterwards to publish what was added.
    Dim p = New ASyncTask(300, "", Nothing)
    p.Run(AddressOf JoinPages, model, AddressOf PrintIt)

  End Sub

  ''' <summary>
  ''' Parameter bag for the async run; PK_Turma is reassigned for each class in JoinPages, so it
  ''' always names the class currently being printed.
  ''' </summary>
  Private Class MyData : Inherits DTOReport
    Public Sub New(pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer, anoLetivo As Integer, totalFaltas As Boolean)
      Me.totalFaltas = totalFaltas
      Me.PKs_Turma = pksTurma
      Me.PK_Turma = pkTurma
      Me.Periodo = periodo
      Me.anoLetivo = anoLetivo
    End Sub
    Public Property Periodo As Integer
    Public Property PKs_Turma As List(Of Integer)
    Public Property PK_Turma As Integer
    Public Property anoLetivo As Integer
    Public Property totalFaltas As Boolean
  End Class
  Private Sub JoinPages(param As Object)
    ' When Turmas has entries, FK_Turma is ignored and each listed class gets its own page;
    ' otherwise only FK_Turma is printed.
    Dim data = CType(param, MyData)
    'se for uma turma de brancas normal somente imprime e sai
    If data.PKs_Turma.Count > 0 Then
      'imprimir um bocado mais
      For Each idTurma In data.PKs_Turma
        data.PK_Turma = idTurma
        ImprimeMapa031(data)
      Next
    Else
      ImprimeMapa031(data)
    End If
  End Sub

  Private Sub PrintIt()
    ' Publishes every page added by AddPage during JoinPages, using the format captured in
    ' Imprime.
    _pdf = Publish(_send, _Tipo, _Extensao, "", False)
  End Sub

  Private Sub ImprimeMapa031(dto As MyData)
    ' The same collection sets both the header columns and the per-student columns by position, so
    ' column N always refers to the same discipline.
    Dim disciplinas As Stack(Of DTODisciplinasTurma) = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack
    'Initiate list of DisciplinaTurma
    For Each disciplina In disciplinas
      ' Spaces are stripped from the abbreviations before they are used as column headers.
      disciplina.Abreviatura = UtilService.RemoveEspacosDisciplina(disciplina.Abreviatura)
    Next
    ImprimeMapa(disciplinas, dto)
  End Sub

  Private Function GetStudentsViewModel(idTurma As Integer, ano As Integer, periodo As Integer) _
    As Dictionary(Of Integer, InovarServices.Angola.AlunoAvaliar)
    'initiate alunos da turma
    Dim alunos = (New TurmaService).DaListaAlunosTurma(idTurma)
    ' Uses configuration record 1 for ordering. Alphabetical order takes priority, then process
    ' number, and otherwise the student's order number in the class.
    Dim configuracao As New InovarDal.DALENSINOBASICO.Configuracao(1)
    Dim nomesNaPauta = configuracao.OrdenarPautasAlfabeticamente

    If nomesNaPauta Then
      alunos = alunos.OrderBy(Function(x) x.NomeAluno).ToList
    ElseIf configuracao.NumeroNaPautaProcesso Then
      alunos = alunos.OrderBy(Function(x) x.NumeroProcesso).ToList
    Else
      alunos = alunos.OrderBy(Function(x) x.NumeroOrdemTurma).ToList
    End If

    'Get the aluno avaliar result from the db (with notas)
    Dim students = New Dictionary(Of Integer, InovarServices.Angola.AlunoAvaliar)
    For Each row In alunos
      ' Enrolment status 9 is skipped here, so these students get no row at all; the later
      ' SituacaoId = 9 check reads a different field.
      If Not row.FK_SituacaoMatricula = 9 Then '9-Assistente
        ' Students are keyed by FK_Aluno, so a repeated student keeps only the last evaluation
        ' that was loaded.
        students(row.FK_Aluno) = (New InovarServices.Angola.AvaliacaoPorAluno).GetAluno(row.FK_Aluno, ano, idTurma)
      End If
    Next
    Return students
  End Function

  Private Sub ImprimeMapa(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
    'Create viewmodel
    Dim alunos = GetStudentsViewModel(dto.PK_Turma, dto.anoLetivo, dto.Periodo)
    ' A class with no evaluable students adds no page, and no warning is shown.
    If Not alunos.Count = 0 Then

      'Define services and data that shouldn't be instantiated multiple times
      Dim serviceEscola = New InovarServices.GLOBAL_.EscolaService
      Dim servicoTurma = New InovarServices.EnsinoBasico.TurmaService
      Dim service As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout

      Dim avCalculation = New InovarServices.Angola.CalculoDeAverbamentosAngola()
      ' The observations list is indexed from zero, so term 1 reads element 0; it needs one entry
      ' per term up to the chosen one.
      Dim Observacoes = service.DaListaObservacoesTurma(dto.PK_Turma)(dto.Periodo - 1)
      Dim footerData = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

      'Trazer a lista de Disciplinas para espalhar pelo Cabecalho
      Dim cellValues = New Dictionary(Of String, Object)
      Dim disciplinasCount = lDisciplinas.Count
      ' Header cells are keyed Disc1doCabecalho, Disc2doCabecalho and so on, then copied onto
      ' disciplinaCabecalho.
      For index As Integer = 1 To disciplinasCount
        cellValues.Add($"Disc{index}doCabecalho", lDisciplinas(index - 1).Abreviatura)
      Next

      'Get Cabecalho
      Dim util = New GLOBAL_.UtilService
      Dim disciplinaCabecalho = New Nota
      util.SetValuesOfDictionaryTo(cellValues, disciplinaCabecalho)

      Dim detailData As New List(Of Nota)
      Dim averbamentosAplicados As New List(Of String)
      For Each aluno In alunos


        Dim notaAluno = New Nota
        Dim infoAluno As New InovarDal.DALIDENT.IdentAluno(aluno.Key)
        notaAluno.Num_Matricula = CStr(infoAluno.NumeroProcesso)
        notaAluno.Nome = infoAluno.Nome

        'Resetup dictionarys
        Dim CPP As New Dictionary(Of String, Object)
        Dim MAC As New Dictionary(Of String, Object)
        Dim CT As New Dictionary(Of String, Object)
        Dim FI As New Dictionary(Of String, Object)
        Dim FT As New Dictionary(Of String, Object)

        ' When the student has no evaluation for a discipline, the cells stay at 0 for CPP, MAC
        ' and absences and empty for CT.
        For index As Integer = 1 To disciplinasCount
          Dim currentDisc = lDisciplinas(index - 1)

          'find the disciplina avaliada
          Dim discAva = aluno.Value.Disciplinas _
                      .Find(Function(x) x.DisciplinaId = currentDisc.PK_Disciplina)

          'build the report 
          Dim resultadoCT = ""
          Dim resultadoMACS = 0.00
          Dim resultadoCPPS = 0.00
          Dim faltasTotais = 0
          Dim faltasInjustificadas = 0

          If discAva IsNot Nothing Then
            Select Case dto.Periodo
              Case 1
                ' Terms 1 and 2 round CT to 2 decimals, but term 3 rounds it to a whole number
                ' (for example, 13.5 becomes 14 with AwayFromZero); a non-numeric CT is copied as
                ' text.
                resultadoCPPS = Math.Round(Utils.CDouble(discAva.CPP1), 2, MidpointRounding.AwayFromZero)

                resultadoMACS = Math.Round(Utils.CDouble(discAva.MAC1), 2, MidpointRounding.AwayFromZero)

                If IsNumeric(discAva.CT1) Then
                  resultadoCT = Math.Round(CDbl(discAva.CT1), 2, MidpointRounding.AwayFromZero)
                Else
                  resultadoCT = discAva.CT1
                End If
                ' Total absences for the term are justified plus unjustified, for example FJ1 2
                ' and FI1 3 give 5.
                faltasTotais = discAva.FJ1 + discAva.FI1
                faltasInjustificadas = discAva.FI1
              Case 2
                resultadoCPPS = Math.Round(Utils.CDouble(discAva.CPP2), 2, MidpointRounding.AwayFromZero)
                resultadoMACS = Math.Round(Utils.CDouble(discAva.MAC2), 2, MidpointRounding.AwayFromZero)
                If IsNumeric(discAva.CT2) Then
                  resultadoCT = Math.Round(CDbl(discAva.CT2), 2, MidpointRounding.AwayFromZero)
                Else
                  resultadoCT = discAva.CT2
                End If
                faltasTotais = discAva.FJ2 + discAva.FI2
                faltasInjustificadas = discAva.FI2
              Case 3
                resultadoCPPS = Math.Round(Utils.CDouble(discAva.CPP3), 2, MidpointRounding.AwayFromZero)
                resultadoMACS = Math.Round(Utils.CDouble(discAva.MAC3), 2, MidpointRounding.AwayFromZero)
                If IsNumeric(discAva.CT3) Then
                  resultadoCT = Math.Round(CDbl(discAva.CT3), 0, MidpointRounding.AwayFromZero)
                Else
                  resultadoCT = discAva.CT3
                End If
                faltasTotais = discAva.FJ3 + discAva.FI3
                faltasInjustificadas = discAva.FI3
            End Select
            'calculate faltas
            If Not dto.totalFaltas Then
              ' When the flag is False, the term values are replaced by sums over all three terms;
              ' for example, FJ 1,0,2 and FI 0,3,1 give 7 total and 4 unjustified.
              faltasTotais = discAva.FJ1 + discAva.FJ2 + discAva.FJ3 + discAva.FI1 + discAva.FI2 + discAva.FI3
              faltasInjustificadas = discAva.FI1 + discAva.FI2 + discAva.FI3
            End If
          End If

          'Set values in viewbodel
          FI.Add($"FI{index}", faltasInjustificadas.ToString)
          FT.Add($"FT{index}", faltasTotais.ToString)
          CT.Add($"CT{index}", resultadoCT)

          ' These students show "-" for CPP and MAC, but CT and absences are still printed.
          If aluno.Value.CEIOuNEE Then
            CPP.Add($"CPP{index}", "-")
            MAC.Add($"MAC{index}", "-")
          Else
            CPP.Add($"CPP{index}", resultadoCPPS.ToString)
            MAC.Add($"MAC{index}", resultadoMACS.ToString)
          End If
        Next
        ' All five per-discipline dictionaries are applied to the same student row, using the keys
        ' built above.
        util.SetValuesOfDictionaryTo(CPP, notaAluno)
        util.SetValuesOfDictionaryTo(CT, notaAluno)
        util.SetValuesOfDictionaryTo(MAC, notaAluno)
        util.SetValuesOfDictionaryTo(FT, notaAluno)
        util.SetValuesOfDictionaryTo(FI, notaAluno)

        'Averbamentos
        Dim av = avCalculation.GetAverbamento(aluno.Value.MatriculaId, dto.PK_Turma,
                                              dto.Periodo, InovarServices.Angola.AverbAngola.None)
        ' These two annotations print their description directly and add nothing to the legend.
        If av.IsIn(InovarServices.Angola.AverbAngola.Desistencia, InovarServices.Angola.AverbAngola.Negativas_por_faltas) Then
          notaAluno.Averbamentos = av.GetDescription
        Else
          Dim avText = ""
          Select Case av
            Case InovarServices.Angola.AverbAngola.CurrículoAlternativo
              notaAluno.Averbamentos = "a)"
              avText = "a) - Aluno com currículo Alternativo (Decreto-Presidencial 20_2011)"
            Case InovarServices.Angola.AverbAngola.Assiduidade
              notaAluno.Averbamentos = "b)"
              avText = "b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa"
            Case InovarServices.Angola.AverbAngola.DataAdmissao
              notaAluno.Averbamentos = "c)"
              avText = "c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa"
            Case InovarServices.Angola.AverbAngola.Transferido
              notaAluno.Averbamentos = "d)"
              avText = "d) - Transferido"
            Case InovarServices.Angola.AverbAngola.FaltasInjustificadas
              notaAluno.Averbamentos = "e)"
              avText = InovarServices.Angola.AverbAngola.FaltasInjustificadas.GetDescription
            Case InovarServices.Angola.AverbAngola.SuspensaoDeMatricula
              notaAluno.Averbamentos = "f)"
              avText = InovarServices.Angola.AverbAngola.SuspensaoDeMatricula.GetDescription
            Case Else
              notaAluno.Averbamentos = av.GetDescription
          End Select
          ' Each legend text is kept once, in the order first seen, and later joined with "; "
          ' into the report footer.
          If avText <> "" AndAlso Not averbamentosAplicados.Contains(avText) Then averbamentosAplicados.Add(avText)

        End If
        'Mudar de turma = transferido de turma
        '0 - Matriculado; 1 - Confirmado; 2 - Anulada; 3 - Transferido; 4 - Excluído por Faltas; 5 - Desistiu; 6 - Concluído; 7 - Transferido de turma
        '8 -Excluido por falta de saldo
        If aluno.Value.SituacaoId = 2 Then
          ' The enrolment status checks below run after the annotation step, so a matching status
          ' overwrites any annotation set above, and the last matching check wins.
          notaAluno.Averbamentos = $"Anulou Matricula ({aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded})"
        End If
        If aluno.Value.SituacaoId = 3 Then
          notaAluno.Averbamentos = $"Transferido ({aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded})"
        End If
        If aluno.Value.SituacaoId = 4 Then
          notaAluno.Averbamentos = $"Excluido por Faltas ({aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded})"
        End If
        If aluno.Value.SituacaoId = 7 Then
          notaAluno.Averbamentos = $"Mudou de Turma ({aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded})"
        End If
        'end averb
        If aluno.Value.SituacaoId = 9 Then
          notaAluno.Averbamentos = $"Assistente ({aluno.Value.DataSituacao.To_ddmmyyyy_ZeroPadded})"
        End If
        detailData.Add(notaAluno)
      Next

      ' Built once per class; the term is printed as its number followed by ".º Trimestre".
      Dim detail = New Relatorios.Alunos.AN11(Me.NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto,
                            servicoTurma.DaNomeAnoTurma(dto.PK_Turma),
                            serviceEscola.DaNomeEscolaPelaTurma(dto.PK_Turma),
                            dto.Periodo.ToString & ".º Trimestre", servicoTurma.DaDesignacaoTurma(dto.PK_Turma), "",
                            footerData.TituloSecretario, footerData.Secretario, footerData.DT,
                            footerData.TituloDocente, footerData.NomeOrgaoGestao, footerData.OrgaoGestao,
                            footerData.EscondeData, footerData.EscondeDiretor, footerData.EscondeDT, footerData.EscondeSecretario,
                            "", String.Join("; ", averbamentosAplicados), Observacoes, "PAUTA DE AVALIAÇÃO")

      detail.AddRows(detailData)
      detail.SetCabecalhoDaTabela(disciplinaCabecalho)
      detail.SetToReport()
      ' Adds the page to the pending output; nothing is published until PrintIt runs.
      AddPage(detail, _Tipo, False)
    End If
  End Sub
End Class
