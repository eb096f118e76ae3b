' Builds and publishes, as a PDF, the "Propostas por disciplina" report for the session's report
' turma: one row per pupil with number, name, the Nota10Ano, Nota11Ano and Nota12Ano values and a
' proposal for the active period. A button click and Print both run ChoosePrintOption, which first
' fixes _periodoAtivo and then calls PrintAll (one page per discipline) or PrintSingle (only the
' session's discipline). Those three methods share _periodoAtivo, _send and _pdf, and the PDF
' property returns whatever the last run left in _pdf.
Imports i9.Services

Public Class S21
  Inherits ButtonTelerik
  Implements IAmReportButton

  ''' <summary>
  ''' This defaults to True. Print overwrites it before each run, and it is passed on when the PDF
  ''' is published, then set back to True.
  ''' </summary>
  Private _send As Boolean = True
  Private _pdf As Byte()
  ''' <summary>
  ''' Set once in the constructor; ChoosePrintOption uses it to skip the Yes/No question and to
  ''' print from the session's discipline list.
  ''' </summary>
  Private fromRelatorios As Boolean
  ''' <summary>
  ''' Compared against 1, 2 and 3 by both print methods; it is only assigned in ChoosePrintOption
  ''' and keeps its previous value (0 on a first run) when no period can be found.
  ''' </summary>
  Private _periodoAtivo As Integer

  Public Sub New(fromRelatorios As Boolean)
    MyBase.New()
    Me.fromRelatorios = fromRelatorios
    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S21")
    ButtonToolTip = "Propostas por disciplina"
    ' Routing the click to ChoosePrintOption means a click uses whatever _send holds, which is
    ' True unless a Print call is under way.
    Me.SetActionToPrintClick(AddressOf ChoosePrintOption)
  End Sub

  Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      Dim d As New Generic.Dictionary(Of ReportDataNeeded, Boolean)
      ' Filling the dictionary from Enum.GetValues gives every ReportDataNeeded value a key, so
      ' any value not set below reads as False rather than being missing.
      For Each en As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
        d(en) = False
      Next
      d(ReportDataNeeded.Turma) = True
      d(ReportDataNeeded.Disciplina) = True
      d(ReportDataNeeded.Professor) = True
      Return d
    End Get
  End Property
  Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return {InovarServices.EnsinoBasico.NivelEnsino.DoisCiclo}
    End Get
  End Property
  Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
    Get
      Return ButtonToolTip
    End Get
  End Property
  Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
    Get
      ' Also used as the file name passed to PublishWithFileName in both print methods.
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
    End Get
  End Property
  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      ' Stays Nothing until a run publishes, and PrintSingle sets it back to Nothing when there
      ' are no pupils.
      Return _pdf
    End Get
  End Property
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    ChoosePrintOption()
  End Sub

  Private Sub ChoosePrintOption()
    Dim s = SessionHelper.GetFromSession

    ' With semesters, the period comes from the active period of the turma's configured
    ' organisation. If the configuration is Nothing or invalid, or no period is active,
    ' _periodoAtivo is left unchanged, so a first run keeps 0 and every proposal stays empty
    ' unless a situation code fills it.
    If EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(s.AnoLectivo.Inteiro) Then
      Dim configTurmaSer = InovarServices.DadosExtraTurmaFactory.GetService(InovarMais.Core.Shared.AppItem.EnsinoBasico)
      Dim configTurma = configTurmaSer.Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres)(s.Report.FK_Turma)
      If configTurma IsNot Nothing AndAlso configTurma.IsOrganizacaoValida() Then
        Dim organizacao = InovarServices.PeriodosConfiguraveis.PeriodosLetivosConfiguraveisService.GetById(configTurma.IdOrganizacao, False)
        ' Only the first period flagged Ativo is used; its PeriodoClassico supplies the 1, 2 or 3
        ' that the print methods test.
        Dim periodoAIMprimr = organizacao.Periodos.FirstOrDefault(Function(x) x.Ativo)
        If periodoAIMprimr IsNot Nothing Then
          _periodoAtivo = periodoAIMprimr.PeriodoClassico
        End If
      End If
    Else
      _periodoAtivo = s.AnoLectivo.Periodo
    End If

    Dim profService As New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout
    Dim verifica = profService.VerificaProfDTTurma(s.Report.FK_Professor, s.Report.FK_Turma)
    ' Cases: professor check true and not fromRelatorios asks the user (Yes runs PrintAll, No runs
    ' PrintSingle); fromRelatorios with at least one session discipline runs PrintAll on that
    ' list; anything else, including fromRelatorios with an empty list, runs PrintSingle.
    If verifica And Not fromRelatorios Then

      MyMsg.YN("Deseja imprimir para todas as disciplinas da turma?", AddressOf PrintAll, AddressOf PrintSingle)
    ElseIf fromRelatorios And s.Report.GetDisciplinas.Count > 0 Then
      PrintAll(s.Report.GetDisciplinas)
    Else
      PrintSingle()
    End If

  End Sub

  ''' <summary>
  ''' When lDisc is Nothing every discipline of the turma comes from TurmaService. Otherwise each
  ''' entry's OfertaTurno is loaded to reach its OfertaCurricular key, and only the discipline id,
  ''' that key and the name are filled; the remaining constructor arguments are zero, empty or
  ''' False.
  ''' </summary>
  Private Sub PrintAll(Optional lDisc As List(Of SessionHelperReport.DadosDisciplina) = Nothing)
    Dim appH = ApplicationHelper.GetFromApplication
    Dim rep As New DTOReport

    Dim tService As New InovarServices.EnsinoBasico.TurmaService
    Dim tServiceNovoLayout As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
    Dim inovEscSerInova As New InovarServices.GLOBAL_.EscolaService
    Dim servCur As New InovarServices.EnsinoBasico.CurriculosService

    Dim idTurma = rep.MySession.Report.FK_Turma
    Dim nomeTurma = tService.DaNomeTurmaComAno(idTurma)


    Dim tService_ = New InovarServices.EnsinoBasico.TurmaService()
    Dim disciplinas_ = New List(Of InovarServices.DALDTOs.DTODisciplinasTurma)

    If lDisc Is Nothing Then
      disciplinas_ = tService_.DaListaDisciplinasTurma(idTurma, False)
    Else
      For Each disc In lDisc
        Dim oferta As New InovarDal.DALENSINOBASICO.OfertaTurno(disc.OfertaTurnoId)
        Dim ofertac As New InovarDal.DALENSINOBASICO.OfertaCurricular(oferta.Fk_OfertaCurricular)
        disciplinas_.Add(New InovarServices.DALDTOs.DTODisciplinasTurma(disc.DisciplinaId, ofertac.Pk_OfertaCurricular, 0, 0, 0, disc.Disciplina, "", 0, "", 0, 0, 0, False, "", 0, False, 0, 0))
      Next
    End If


    For Each disciplina In disciplinas_
      ' All OfertaTurno rows of the discipline's OfertaCurricular are read, so pupils of every
      ' turno of that offer are listed, whereas PrintSingle uses only the professor's turno ids
      ' from the session.
      Dim ofertasTurno = InovarDal.DALENSINOBASICO.DB.Select() _
                          .From(InovarDal.DALENSINOBASICO.OfertaTurno.Schema) _
                          .Where(InovarDal.DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular) _
                          .IsEqualTo(disciplina.FK_OfertaCurricular) _
                          .ExecuteAsCollection(Of InovarDal.DALENSINOBASICO.OfertaTurnoCollection)()

      Dim ofertasTurnoIDs = (From ot In ofertasTurno
                             Select ot.Pk_OfertaTurno).Distinct

      Dim alunosNovoLayout = tServiceNovoLayout.DaListaDeAlunosComPropostasAvaliacao(idTurma, ofertasTurnoIDs, disciplina.PK_Disciplina)
      ' Ordered by NumeroOrdem before SetStudentsSorted is applied to the list.
      Dim alunosNovoLayoutSort = (From al In alunosNovoLayout Select al Order By al.NumeroOrdem).ToList

      Dim rel As New Relatorios.Alunos.S21.Relatorio
      Dim frm As New Relatorios.Alunos.S21.Formula With {.Turma = nomeTurma}

      frm.Discplina = disciplina.Disciplina
      frm.AnoLetivo = rep.MySession.AnoLectivo.Texto
      frm.Curso = servCur.DaCursoDaTurma(idTurma).Nome
      frm.Escola = inovEscSerInova.DaNomeEscolaPelaTurma(idTurma)
      Utils.SetStudentsSorted(alunosNovoLayoutSort,
                              Function(x) x.Nome,
                              Function(x) x.NumeroOrdem,
                              Function(x) x.Processo)
      For Each aluno In alunosNovoLayoutSort

        Dim proposta As String = ""
        ' Any period value other than 1, 2 or 3 leaves the proposal as an empty string.
        If _periodoAtivo = 1 Then
          proposta = aluno.NotaProposta1Periodo
        ElseIf _periodoAtivo = 2 Then
          proposta = aluno.NotaProposta2Periodo
        ElseIf _periodoAtivo = 3 Then
          proposta = aluno.NotaProposta3Periodo
        End If
        Dim num = aluno.NumeroOrdem
        ' The Numero column then shows Processo, while the ordering above still starts from
        ' NumeroOrdem.
        If appH.Config.NumPautaTurmaProcesso Then
          num = aluno.Processo
        End If

        ' The checks run in sequence and a later match overwrites an earlier one, so matrícula
        ' codes win over disciplina codes: FK_SituacaoDisciplina 2 with FK_SituacaoDaMatricula 3
        ' ends as "TR", not "AM".
        If aluno.FK_SituacaoDisciplina = 2 Then
          proposta = "AM"
        End If
        If aluno.FK_SituacaoDisciplina = 4 Then
          proposta = "EF"
        End If
        If aluno.FK_SituacaoDaMatricula = 7 Then
          proposta = "MT"
        End If
        If aluno.FK_SituacaoDaMatricula = 3 Then
          proposta = "TR"
        End If
        If aluno.FK_SituacaoDaMatricula = 10 Then
          proposta = "AB"
        End If
        If aluno.FK_SituacaoDaMatricula = 11 Then
          proposta = "F"
        End If

        frm.Notas.Add(New Relatorios.Alunos.S21.Formula.AlunoNota() With
                      {
                      .Numero = num,
                      .Nome = aluno.Nome,
                      .nota_10 = aluno.Nota10Ano,
                      .nota_11 = aluno.Nota11Ano,
                      .nota_12 = aluno.Nota12Ano,
                      .Proposta = proposta
                      })

      Next

      rel.SetToReport(frm)
      ' A discipline with no pupils still adds a page with no rows, because this method has no
      ' empty check, unlike PrintSingle.
      Me.AddPage(rel)
    Next

    ' All pages added above are published together as one PDF, using the _send chosen for this
    ' run.
    _pdf = Me.PublishWithFileName(_send, InovarMais.Core.Shared.DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio, False)
    _send = True


  End Sub

  ''' <summary>
  ''' Prints only the session's discipline, limited to the turno ids in IDsOfertaTurnoProfessor,
  ''' with the discipline name taken from Reporting_Nome_Disciplina.
  ''' </summary>
  Private Sub PrintSingle()
    Dim appH = ApplicationHelper.GetFromApplication
    Dim rep As New DTOReport

    Dim tService As New InovarServices.EnsinoBasico.TurmaService
    Dim tServiceNovoLayout As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
    Dim inovEscSerInova As New InovarServices.GLOBAL_.EscolaService
    Dim servCur As New InovarServices.EnsinoBasico.CurriculosService

    Dim idTurma = rep.MySession.Report.FK_Turma
    Dim nomeTurma = tService.DaNomeTurmaComAno(idTurma)
    Dim alunosNovoLayout = tServiceNovoLayout.DaListaDeAlunosComPropostasAvaliacao(idTurma, rep.MySession.Report.IDsOfertaTurnoProfessor, rep.MySession.Report.FK_Disciplina)
    Dim alunosNovoLayoutSort = (From al In alunosNovoLayout Select al Order By al.NumeroOrdem).ToList

    ' With no pupils nothing is published, and PDF is left empty.
    If alunosNovoLayoutSort.Count = 0 Then
      _pdf = Nothing
      MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
      Exit Sub
    End If

    Dim rel As New Relatorios.Alunos.S21.Relatorio
    Dim frm As New Relatorios.Alunos.S21.Formula With {.Turma = nomeTurma}

    frm.Discplina = rep.MySession.Report.Reporting_Nome_Disciplina
    frm.AnoLetivo = rep.MySession.AnoLectivo.Texto
    frm.Curso = servCur.DaCursoDaTurma(idTurma).Nome
    frm.Escola = inovEscSerInova.DaNomeEscolaPelaTurma(idTurma)
    Utils.SetStudentsSorted(alunosNovoLayoutSort,
                            Function(x) x.Nome,
                            Function(x) x.NumeroOrdem,
                            Function(x) x.Processo)
    For Each aluno In alunosNovoLayoutSort

      Dim proposta As String = ""
      If _periodoAtivo = 1 Then
        proposta = aluno.NotaProposta1Periodo
      ElseIf _periodoAtivo = 2 Then
        proposta = aluno.NotaProposta2Periodo
      ElseIf _periodoAtivo = 3 Then
        proposta = aluno.NotaProposta3Periodo
      End If
      ' Same numbering, proposal and situation-code rules as PrintAll, so a change to one loop
      ' must be mirrored in the other.
      Dim num = aluno.NumeroOrdem
      If appH.Config.NumPautaTurmaProcesso Then
        num = aluno.Processo
      End If

      If aluno.FK_SituacaoDisciplina = 2 Then
        proposta = "AM"
      End If
      If aluno.FK_SituacaoDisciplina = 4 Then
        proposta = "EF"
      End If
      If aluno.FK_SituacaoDaMatricula = 7 Then
        proposta = "MT"
      End If
      If aluno.FK_SituacaoDaMatricula = 3 Then
        proposta = "TR"
      End If
      If aluno.FK_SituacaoDaMatricula = 10 Then
        proposta = "AB"
      End If
      If aluno.FK_SituacaoDaMatricula = 11 Then
        proposta = "F"
      End If

      frm.Notas.Add(New Relatorios.Alunos.S21.Formula.AlunoNota() With
                    {
                    .Numero = num,
                    .Nome = aluno.Nome,
                    .nota_10 = aluno.Nota10Ano,
                    .nota_11 = aluno.Nota11Ano,
                    .nota_12 = aluno.Nota12Ano,
                    .Proposta = proposta
                    })

    Next

    rel.SetToReport(frm)
    ' Publishes this single report directly through the overload that takes rel, without adding
    ' pages through AddPage.
    _pdf = Me.PublishWithFileName(rel, _send, InovarMais.Core.Shared.DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio)
    _send = True

  End Sub

End Class
