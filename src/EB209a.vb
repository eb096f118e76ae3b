' Produces the per-student DL 54 support-measures report. Each chosen student gets one table page
' per block of up to 15 subjects: rows are the student's accommodations, and columns mark with X
' the subjects each one applies to. The interactive path runs from Print() validation to a
' pre-print options dialog, then to Print(conf), which gathers class data and the student list.
' ASyncTask then runs PrintMassiveData, and SendReport publishes the pages. The communications
' path skips the dialog and builds one student straight away as a Word document, while _tipo,
' _send and _pdf are set by each path before pages are added and published.
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarServices.DALDTOs
Imports Relatorios.Alunos
Imports DL54

Public Class EB209a
  Inherits ButtonTelerik
  Implements IAmReportButton
  Implements IAmReportComunicacoes

  ''' <summary>
  ''' Carries what one run needs from PreencheDadosComuns into per-student generation; Alunos is
  ''' filled afterwards by the caller.
  ''' </summary>
  Private Class MyData
    Public Class Aluno
      Public Property IdAluno As Integer
      Public Property IdMatric As Integer
      Public Property Nome As String
      Public Sub New(idAluno As Integer, idMatric As Integer, nome As String)
        Me.IdAluno = idAluno
        Me.IdMatric = idMatric
        Me.Nome = nome
      End Sub
    End Class
    Public Property Alunos As List(Of Aluno)
    Public Property IdTurma As Integer
    Public Property AnoLetivo As Integer
    Public Property AnoLetivoTexto As String
    Public Property IDRelatorio As String
    Public Property NomeTurma As String
    Public Property Aplicacao As AppItem
    Public Property DisciplinasTurma As New List(Of DL54_DisciplinaComNome)
    Public Property MostraLogotipoRodape As Boolean
  End Class


  ''' <summary>
  ''' Passed to Publish; stays True unless Print(send) or a communications call sets it.
  ''' </summary>
  Private _send As Boolean = True
  Private _pdf As Byte()
  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      Return _pdf
    End Get
  End Property

  ''' <summary>
  ''' Read later by AddPage and Publish, so it must be set before any page is generated.
  ''' </summary>
  Private _tipo As DownloadContentType
  Private _isProfissional As Boolean
  ''' <summary>
  ''' When False, Print() neither requires a class nor offers the all-students option.
  ''' </summary>
  Private _opcaoTodosAlunos As Boolean = True
  Public Sub New(isProfissional As Boolean, Optional comOpcaoTodosAlunos As Boolean = True)

    ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB209a")
    ButtonToolTip = "DL 54: Submedidas (aluno)"
    _isProfissional = isProfissional
    _opcaoTodosAlunos = comOpcaoTodosAlunos
    SetActionToPrintClick(AddressOf Print)
  End Sub
  Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      ' Every enum value gets a key set to False first, so only class, student and students end up
      ' enabled.
      Dim L As New Dictionary(Of ReportDataNeeded, Boolean)
      For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
        L(val) = False
      Next
      L(ReportDataNeeded.Turma) = True
      L(ReportDataNeeded.Aluno) = True
      L(ReportDataNeeded.Alunos) = True
      Return L
    End Get
  End Property

  Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return {}
    End Get
  End Property

  Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
    Get
      Return ButtonToolTip
    End Get
  End Property

  Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
    Get
      Return ButtonText
    End Get
  End Property

  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub

  Public Sub Print()
    Dim ses = SessionHelper.GetFromSession
    ' A class is required only when the all-students option can be offered, because that option
    ' lists the class's students.
    If _opcaoTodosAlunos AndAlso ses.Report.Turmas.Count = 0 Then
      MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
      Exit Sub
    End If
    ' Stops when the zero check on the focused student and enrolment keys holds and no enrolments
    ' are selected, leaving nobody to print.
    If 0.IsIn(ses.Report.FK_Aluno, ses.Report.FK_Matricula) AndAlso ses.Report.Matriculas.Count = 0 Then
      MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
      Exit Sub
    End If

    ' The format choice is always offered; the footer-logo option carries its label text as its
    ' argument.
    Dim lp As New List(Of Tuple(Of PrePrint.Opcao, Object()))({
                                             Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})})
    If _opcaoTodosAlunos Then lp.Add(Tuple.Create(PrePrint.Opcao.TodosAlunos, New Object() {}))
    lp.Add(Tuple.Create(PrePrint.Opcao.MostraLogotipoRodape, New Object() {"Mostrar logótipo de financiamento no rodapé"}))
    ' The dialog calls back Print(conf) with the chosen options.
    PrePrint.Open(AddressOf Print, lp.ToArray)
  End Sub
  Private Sub Print(conf As PrePrintDTO)

    Dim ses = SessionHelper.GetFromSession

    ' Kept in a field because AddPage and Publish run after this method returns.
    _tipo = conf.Formato

    Dim dados = PreencheDadosComuns(ses.Report.FK_Turma, ses.AnoLectivo.Inteiro, ses.AnoLectivo.Texto, conf.MostraLogotipoRodape)

    Dim lalunos As List(Of DTOAlunoMatriculaSimples)
    If conf.TodosAlunos Then
      ' The application follows _isProfissional; MyData.Aluno keeps each enrolment id for the
      ' subject lookup.
      lalunos = DL54_Service_PorAplicacao.GetAlunosTurma(If(_isProfissional, AppItem.Profissional, AppItem.EnsinoBasico), ses.Report.FK_Turma)
      dados.Alunos = lalunos.
          Select(Function(a) New MyData.Aluno(a.IdAluno, a.IdMatricula, a.Nome)).ToList
    Else
      ' A student on screen is written into the session selection, keyed by enrolment, so they
      ' are always printed. An existing entry for that enrolment is overwritten.
      If Not 0.IsIn(ses.Report.FK_Aluno, ses.Report.FK_Matricula) Then ses.Report.Matriculas(ses.Report.FK_Matricula) = ses.Report.FK_Aluno
      ' Names are looked up by student id; an enrolment whose student has no entry in the map is
      ' skipped.
      Dim hashAlunos = InovarServices.EnsinoBasico.UtilService.HashNomesAlunos(ses.Report.Matriculas.Values.ToList)
      dados.Alunos = New List(Of MyData.Aluno)
      For Each p In ses.Report.Matriculas
        If hashAlunos.ContainsKey(p.Value) Then dados.Alunos.Add(New MyData.Aluno(p.Value, p.Key, hashAlunos(p.Value)))
      Next
    End If

    ' PrintMassiveData receives dados as its parameter, and SendReport is the follow-up that
    ' publishes the added pages.
    Dim port As New ASyncTask(300, "", Nothing)
    port.Run(AddressOf Me.PrintMassiveData, dados, AddressOf SendReport)

  End Sub
  Private Sub PrintMassiveData(param As Object)

    Dim dados As MyData = param
    ' Students are processed in list order; those without accommodations add no pages.
    For Each p In dados.Alunos
      GenerateRpts(dados, p.IdAluno, p.IdMatric, p.Nome)
    Next

  End Sub
  Private Sub SendReport()
    ' Publishes every page added so far in the chosen format and keeps the bytes for the PDF
    ' property.
    _pdf = Publish(_send, _tipo, "")
  End Sub

#Region "DRY"
  Private Sub GenerateRpts(conf As MyData, idAluno As Integer, idMatricula As Integer,
                           nomeAluno As String)
    ' One Construtor header is shared by all of this student's pages.
    Dim acomodacoes = DL54_AcomodacoesAlunoService.
                        GetAcomodacoesTurmaAlunoDisciplinas(conf.Aplicacao, conf.IdTurma, idAluno)
    ' A student with no accommodations in this class gets no page.
    If acomodacoes.Any = False Then Exit Sub

    Dim ldisciplinas = DL54_Service_PorAplicacao.GetDisciplinasAlunoMatriculado(conf.Aplicacao, idMatricula, True)
    ' Collects accommodation subjects the student is not enrolled in, matched on id, group and
    ' type.
    Dim ldisciplinasAluno = acomodacoes.SelectMany(Function(x) x.DisciplinaAlunos).
                      Where(Function(x) ldisciplinas.Any(Function(z) z.Disciplina.IsEqual(x.Id, x.IdGrupo, x.IdTipo)) = False).ToList
    If ldisciplinasAluno.Any Then
      ' When such subjects exist, the columns become the class subjects that are either one of
      ' them or enrolled ones, in class-subject order. Enrolled subjects missing from the class
      ' list then drop out. Otherwise the enrolled list is used as is.
      ldisciplinas = conf.DisciplinasTurma.FindAll(Function(x) ldisciplinasAluno.
                                                   Any(Function(z) x.Disciplina.IsEqual(z.Id, z.IdGrupo, z.IdTipo)) OrElse
                                                   (ldisciplinas.Any(Function(w) w.Disciplina.IsEqual(x.Disciplina))))
    End If

    Dim ctr = New Relatorios.Alunos.EB209a.Construtor() With {.AnoLetivo = conf.AnoLetivoTexto,
                                                              .NomeAluno = nomeAluno,
                                                              .Turma = conf.NomeTurma,
                                                              .IDRelatorio = conf.IDRelatorio}

    Const NUM_DISCIPLINAS_TABELA1 = 15

    ' With 32 subjects, idx takes 0, 15 and 30, giving pages of 15, 15 and 2 columns; every page
    ' repeats all accommodation rows.
    For idx As Integer = 0 To ldisciplinas.Count - 1 Step NUM_DISCIPLINAS_TABELA1
      Dim disciplinasTabela As List(Of DL54_DisciplinaComNome) = ldisciplinas.Skip(idx).Take(NUM_DISCIPLINAS_TABELA1).ToList
      ' Each chunk holds at least one subject, so GenerateRpt returns a report here.
      Using rpt = GenerateRpt(disciplinasTabela, acomodacoes, ctr, conf.MostraLogotipoRodape)
        AddPage(rpt, _tipo, False)
      End Using
    Next
  End Sub
  Private Function GenerateRpt(ldisciplinas As List(Of DL54_DisciplinaComNome),
                               acomodacoes As List(Of AcomodacoesAlunosDisciplinas),
                               ctr As Relatorios.Alunos.EB209a.Construtor,
                               mostraLogotipoRodape As Boolean) As Telerik.Reporting.Report
    ' Only reached with an empty list; no report is built then.
    If ldisciplinas.Any = False Then Return Nothing

    Dim util = New InovarServices.GLOBAL_.UtilService

    '#Region "cabecalho"
    Dim rptCabecalho = New Relatorios.Alunos.EB209a.Cabecalho()
    Dim ldict = New Dictionary(Of String, Object)

    Dim numColunas = ldisciplinas.Count
    For idx = 1 To numColunas
      ' The header keys Disciplina1 to DisciplinaN match the keys set on every data row, keeping
      ' header and cells in the same column.
      ldict("Disciplina" & idx) = ldisciplinas(idx - 1).NomeReduzido
    Next

    util.SetValuesOfDictionaryTo(ldict, rptCabecalho)

    '#End Region

    '#Region "dados"
    Dim rptData = New List(Of Relatorios.Alunos.EB209a.Dados)
    ' One row per accommodation, in the order DefaultOrder gives.
    For Each item In AcomodacoesAlunosDisciplinas.DefaultOrder(acomodacoes)
      Dim ritem As New Relatorios.Alunos.EB209a.Dados()

      Dim total = 0
      ldict = New Dictionary(Of String, Object)
      numColunas = ldisciplinas.Count
      For idx = 1 To numColunas
        Dim disciplina = ldisciplinas(idx - 1)
        ' Id, group and type must all match; the same id under another group or type leaves the
        ' cell blank.
        If item.DisciplinaAlunos.Any(Function(x) x.Id = disciplina.Disciplina.Id AndAlso
                                         x.IdGrupo = disciplina.Disciplina.IdGrupo AndAlso
                                         x.IdTipo = disciplina.Disciplina.IdTipo) Then
          ldict("Disciplina" & idx) = "X"
          ' The total counts marks on this page only: an accommodation marked in 3 of the first 15
          ' subjects and 2 of the rest shows 3, then 2.
          total += 1
        Else
          ' Every column key gets a value on every row, blank when unmarked.
          ldict("Disciplina" & idx) = ""
        End If
      Next
      util.SetValuesOfDictionaryTo(ldict, ritem)

      ritem.GrupoMedida = item.NomeMedida
      ritem.Grupo = item.Acomodacao.Categoria.Descricao
      ritem.Acomodacao = item.Acomodacao.Descricao
      ritem.Total = total

      rptData.Add(ritem)
    Next
    '#End Region

    Dim rpt As New Relatorios.Alunos.EB209a(ctr, mostraLogotipoRodape)
    rpt.setToCabecalho(rptCabecalho)
    rpt.setToReport(rptData)

    Return rpt
  End Function
  Private Function PreencheDadosComuns(idTurma As Integer, anoLetivo As Integer, anoLetivoTexto As String, mostraLogotipoRodape As Boolean) As MyData
    ' Defaults to basic education; professional classes switch both the application and the
    ' service that names the class.
    Dim aplicacao = AppItem.EnsinoBasico
    Dim nomeTurma = ""
    If _isProfissional Then
      aplicacao = AppItem.Profissional
      nomeTurma = (New InovarProfissionalDAL.DAL.TurmaService).DaNomeDaTurma(idTurma)
    Else
      nomeTurma = (New InovarServices.EnsinoBasico.TurmaService).DaNomeTurmaComAno(idTurma, " ")
    End If
    Dim dados As New MyData() With {
                                               .Aplicacao = aplicacao,
                                               .AnoLetivo = anoLetivo,
                                               .AnoLetivoTexto = anoLetivoTexto,
                                               .IDRelatorio = ButtonText,
                                               .IdTurma = idTurma,
                                               .NomeTurma = nomeTurma,
                                               .MostraLogotipoRodape = mostraLogotipoRodape
                                               }
    ' Class subjects are loaded once per run and reused by GenerateRpts for every student.
    dados.DisciplinasTurma = DL54_Service_PorAplicacao.GetDisciplinasTurma(dados.Aplicacao, dados.IdTurma)

    Return dados
  End Function
#End Region

#Region "COMUNICACOES"
  Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer,
                               idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes

    ' Pages, result and format are reset so nothing from an earlier run is published with this
    ' one.
    ClearPages()
    _pdf = Nothing
    _send = send
    _tipo = DownloadContentType.MSWord
    HideWarningMessage()
    Dim anolEtivo = dtoR.MySession.AnoLectivo
    PrintComunicacoesImplementation(send, idMatricula, idAluno, idTurma, anolEtivo.Inteiro, anolEtivo.Texto)
  End Sub
  Public Sub PrintComunicacoesImplementation(send As Boolean, idMatricula As Integer, idAluno As Integer,
                               idTurma As Integer, anoLetivo As Integer, anoLetivoTexto As String)
    ' Repeats the reset because this method is also public and may be called directly.
    ClearPages()
    _pdf = Nothing
    _send = send
    _tipo = DownloadContentType.MSWord
    HideWarningMessage()
    ' The footer logo is never shown on this path.
    Dim dados = PreencheDadosComuns(idTurma, anoLetivo, anoLetivoTexto, False)
    Dim nomeAluno = InovarServices.EnsinoBasico.AlunoService.GetNomeAluno(idAluno)
    ' Runs synchronously for one student; if there are no accommodations, SendReport publishes
    ' without any page from this call.
    GenerateRpts(dados, idAluno, idMatricula, nomeAluno)
    SendReport()

  End Sub
#End Region

End Class
