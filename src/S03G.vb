''' <summary>
''' Builds the annual class grade sheet as a Telerik report, for one class or for several. Print
''' checks that the session has a class selected and opens the PrePrint dialog, which calls Imprime
''' back with the chosen format and name style. Imprime runs ImprimeMapa003 for each selected class.
''' That method loads the class's subjects, splits them into fixed-width pages, and hands each page
''' to ImprimeReportTelerik, which fills the report and adds it with AddPage. All the added pages
''' are then published together. ImprimeMapa003 and ImprimeReportTelerik share the momentos and
''' turmaComSemestres fields, and Imprime shares _tipo, so the calls must run in that order.
''' </summary>
Public Class S03G : Inherits ButtonTelerik : Implements IAmReportButton

  ''' <summary>
  ''' True by default, so a button click sends the file; the Print(send) overload can overwrite it
  ''' before printing.
  ''' </summary>
  Private _send As Boolean = True
  Private _pdf As Byte()
  ''' <summary>
  ''' The output format chosen in the dialog, stored by Imprime so that every later AddPage call
  ''' uses it.
  ''' </summary>
  Private _tipo As InovarMais.Core.Shared.DownloadContentType
  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      Return _pdf
    End Get
  End Property


#Region "Construtor"

  Public Sub New()

    Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S03G")
    Me.ButtonToolTip = "Pauta Anual"

    Me.SetActionToPrintClick(AddressOf Print)

  End Sub

#End Region

  Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
    Get
      Return Me.ButtonToolTip
    End Get
  End Property

  Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
    Get
      ' Passes ButtonText, which the constructor already built with this same helper.
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
    End Get
  End Property

  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub

  Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return {InovarServices.EnsinoBasico.NivelEnsino.GestaoCurricular}
    End Get
  End Property

  Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      ' Every ReportDataNeeded value gets a key set to False, so callers always find each key;
      ' only Turma and Turmas are then flagged.
      Dim lista As New Dictionary(Of ReportDataNeeded, Boolean)

      For Each item In System.Enum.GetValues(GetType(ReportDataNeeded))
        lista(item) = False
      Next

      lista(ReportDataNeeded.Turma) = True
      lista(ReportDataNeeded.Turmas) = True

      Return lista

    End Get
  End Property

  Private Sub Print()

    Dim session = SessionHelper.GetFromSession
    ' Stops only when neither a single class nor a class list is selected; either one is enough to
    ' go on.
    If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
      MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
      Exit Sub
    End If

    PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.FormatoNomeAluno)

  End Sub

  Private Sub Imprime(ByVal dto As PrePrintDTO)

    _tipo = dto.Formato

    Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
    Dim listaStream As New List(Of System.IO.Stream)
    Dim session = SessionHelper.GetFromSession

    ' A non-empty class list wins over FK_Turma when both are set.
    If session.Report.Turmas.Count > 0 Then

      For Each keyValuepair In session.Report.Turmas
        ImprimeMapa003(keyValuepair.Key, session.AnoLectivo.Inteiro, dto.FormatoNomeAluno, dto.ExcelComRodape)
      Next

    Else

      ImprimeMapa003(session.Report.FK_Turma, session.AnoLectivo.Inteiro, dto.FormatoNomeAluno, dto.ExcelComRodape)

    End If

    Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    ' Publishes every page added during the loop under the short report name and keeps the result
    ' for the PDF property.
    _pdf = PublishWithFileName(_send, dto, Me.NomeReduzidoRelatorio)

    Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default

  End Sub

  Private Sub ImprimeMapa003(pkTurma As Integer, anoLetivo As Integer, formatoNome As InovarServices.FormatoNomeAluno, excelComRodape As Boolean)

    Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
    Dim tService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
    Dim disciplinas = tService.DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True)

    ' This placeholder subject fills the unused columns so that each page gets exactly
    ' PUB_disciplinasPorFolha subjects; the same instance is reused for every gap.
    Dim discVazia As New InovarServices.DALDTOs.DTODisciplinasTurma(0, 0, 0, 0, 0, "", "", 0, "", 0, 0, 0, False, "", 0, False, 0, 0)

    ' Eight columns by default. Schools that use semesters switch to 9 for Semestral organisation
    ' or 6 for Trimestral, and Anual keeps 8.
    Dim PUB_disciplinasPorFolha As Integer = 8

    ' Reset for each class so that one class's periods never carry over to the next.
    momentos = New List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo)

    If Vars.SingularCases.EscolaUsaSemestres(anoLetivo) Then

      Dim dadosSemestre = InovarServices.DadosExtraTurmaFactory.GetService(InovarMais.Core.Shared.AppItem.Pedagogico).Get(Of InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres)(pkTurma)

      Select Case InovarDal.DataAcessFactorys.OrganizacaoFactory.GetById(dadosSemestre.IdOrganizacao).Tipo
        Case InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Anual : PUB_disciplinasPorFolha = 8
        Case InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Semestral : PUB_disciplinasPorFolha = 9
        Case InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Trimestral : PUB_disciplinasPorFolha = 6
      End Select


      turmaComSemestres = True

      ' Only non-intercalary periods become evaluation moments.
      momentos = dadosSemestre.Periodos.FindAll(Function(x) x.Intercalar = False)

    Else

      turmaComSemestres = False
      ' Years without semesters always use three fixed moments, with Ids 1 to 3.
      momentos.Add(New InovarDal.IdentOrmModel.OrganizacaoPeriodo With {.Id = 1})
      momentos.Add(New InovarDal.IdentOrmModel.OrganizacaoPeriodo With {.Id = 2})
      momentos.Add(New InovarDal.IdentOrmModel.OrganizacaoPeriodo With {.Id = 3})
    End If

    ' Single-page case. With 5 subjects and 8 per page, the loop runs index 5 to 7 and adds 3
    ' placeholders; with exactly 8 subjects, 8 To 7 adds none.
    If disciplinas.Count <= PUB_disciplinasPorFolha Then

      Dim count = disciplinas.Count
      Dim folhasFaltam = PUB_disciplinasPorFolha - 1

      For index = count To folhasFaltam
        disciplinas.Add(discVazia)
      Next

      ImprimeReportTelerik(disciplinas, pkTurma, formatoNome, excelComRodape)

    Else
      ' With 19 subjects and 8 per page, Ceiling(2.375) gives 3 pages: 8 subjects, then 8, then 3
      ' plus 5 placeholders.
      Dim paginas = CInt(Math.Ceiling(disciplinas.Count / PUB_disciplinasPorFolha))


      For ind = 1 To paginas

        Dim lDiscp As New List(Of InovarServices.DALDTOs.DTODisciplinasTurma)
        Dim discFaltam = PUB_disciplinasPorFolha - 1

        For index = 0 To discFaltam
          ' Each pass takes the front subject and removes it from the list. Once the list is
          ' empty, Item(0) throws and the Catch adds a placeholder instead, which pads the last
          ' page to full width.
          Try
            lDiscp.Add(disciplinas.Item(0))
            disciplinas.RemoveAt(0)
          Catch ex As Exception
            lDiscp.Add(discVazia)
          End Try
        Next

        ImprimeReportTelerik(lDiscp, pkTurma, formatoNome, excelComRodape)
      Next

    End If

  End Sub

  ''' <summary>
  ''' Set by ImprimeMapa003 and read by ImprimeReportTelerik instead of being passed as parameters.
  ''' </summary>
  Private turmaComSemestres As Boolean
  Private momentos As List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo)

  Private Sub ImprimeReportTelerik(lDiscp As List(Of InovarServices.DALDTOs.DTODisciplinasTurma), idTurma As Integer, formatoNome As InovarServices.FormatoNomeAluno, excelComRodape As Boolean)

    Dim qTurma As New InovarDal.DALENSINOBASICO.Turma(idTurma)

    Dim qAno As New InovarDal.DALIDENT.NomeAnoEscolar(qTurma.Fk_Ano)
    Dim nomeCurso = (New InovarServices.EnsinoBasico.CurriculosService).DaNomeCursoDaTurma(qTurma.Pk_Turma)

    ' The service returns the students with their marks, limited to the subjects in this page's
    ' chunk and to the moments chosen earlier.
    Dim dto = (New InovarServices.EnsinoSecundario.ImpressoesService).ImprimirMapa003AnualTelerik(idTurma,
                                                                                                  lDiscp,
                                                                                                  (ApplicationHelper.GetFromApplication.Config.NumPautaTurmaProcesso),
                                                                                                  SessionHelper.GetFromSession.AnoLectivo.Inteiro,
                                                                                                  ApplicationHelper.GetFromApplication.Config.OrdenarPautaAlfabeticamente,
                                                                                                  momentos,
                                                                                                  turmaComSemestres,
                                                                                                  formatoNome)

    ' A page without students is skipped with a warning, so with several pages or classes this
    ' message can appear more than once.
    If dto.alunos.Count = 0 Then
      MyMsg.W("Não existem dados para imprimir.")
      Exit Sub
    End If

    Dim __sAuxEscola As New InovarServices.GLOBAL_.EscolaService()
    ' The report layout defaults to Anual. It changes only when this class has a valid semester
    ' configuration whose organisation is Semestral or Trimestral; this lookup is separate from
    ' the one in ImprimeMapa003.
    Dim _organizacao As Relatorios.Alunos.S003_Anual.Organizacao = (Relatorios.Alunos.S003_Anual.Organizacao.Anual)
    Dim _cfg = New MomentosDeAvaliacaoHelper(qTurma.Pk_Turma)
    If Not _cfg.configSemestre Is Nothing AndAlso _cfg.configSemestre.IsOrganizacaoValida Then
      Select Case InovarDal.DataAcessFactorys.OrganizacaoFactory.GetById(_cfg.configSemestre.IdOrganizacao).Tipo
        Case InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Semestral : _organizacao = (Relatorios.Alunos.S003_Anual.Organizacao.Semestre)
        Case InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Trimestral : _organizacao = (Relatorios.Alunos.S003_Anual.Organizacao.Trimestre)
      End Select
    End If
    Dim report As New Relatorios.Alunos.S003_Anual.Relatorio(_organizacao,
                                                             "S03G",
                                                             New DTOReport().GetFooterDataPautaFrequencia(idTurma).MostraLogoFSE)

    Dim formula As New Relatorios.Alunos.S003_Anual.Formula

    Dim esObrigatiras As String = dto.alineas
    Dim lengendaNotas As String = dto.lengedaNotas

    Dim lista As New List(Of String)
    lista.Add(esObrigatiras)
    lista.Add(lengendaNotas)

    ' Empty parts are dropped so the join adds no stray separator; if only the legend is present,
    ' it appears alone.
    lista.RemoveAll(Function(x) String.IsNullOrEmpty(x))

    formula.Alienas = String.Join("; ", lista)
    formula.Ano = qAno.Designacao
    formula.AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
    formula.DTNome = "Diretor(a) de Turma"
    formula.Escola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao

    formula.ListaDados = New List(Of Relatorios.Alunos.S003_Anual.Formula.Dados)

    Dim serviceUtil As New InovarServices.GLOBAL_.UtilService

    For Each aluno As InovarServices.EnsinoSecundario.ImpressoesService.DTOS03GTelerik.Aluno In dto.alunos

      Dim formulaDados As New Relatorios.Alunos.S003_Anual.Formula.Dados
      formulaDados.Averbamentos = aluno.averbamento
      formulaDados.Nome = aluno.nome
      formulaDados.NProcesso = aluno.numProcesso
      formulaDados.NMatricula = aluno.numMatricula

      Dim dictionari = New Dictionary(Of String, Object)
      Dim tamanho = aluno.disciplinas.Count

      ' Keys follow the 1-based column number. A second subject with three marks yields Disc2,
      ' Disc2_CF, Disc2_CIF and Disc2_Nota1 to Disc2_Nota3.
      For ind = 1 To tamanho

        Dim disciplina = aluno.disciplinas.Item(ind - 1)


        dictionari("Disc" & ind) = disciplina.dtoDisciplina.Abreviatura

        dictionari("Disc" & ind & "_CF") = disciplina.cf
        dictionari("Disc" & ind & "_CIF") = disciplina.cif

        Dim avaliacoesCount = disciplina.avaliacoes.Count
        For indice = 1 To avaliacoesCount
          Dim avaliacao = disciplina.avaliacoes.Item(indice - 1)
          dictionari("Disc" & ind & "_Nota" & indice) = avaliacao.avaliacao
        Next
      Next

      ' Applies the keyed values to this student's row.
      serviceUtil.SetValuesOfDictionaryTo(dictionari, formulaDados)

      formula.ListaDados.Add(formulaDados)

    Next


    formula.NomeCurso = nomeCurso
    formula.OrgaoGestao = "Diretor(a)"
    formula.Secretario = "Secretário(a)"
    formula.Turma = qTurma.Designacao

    report.SetToReport(formula)

    ' Each subject chunk becomes its own page; Imprime publishes all the pages afterwards.
    AddPage(report, _tipo, excelComRodape)

  End Sub

End Class
