' Two report buttons live here. EB233 asks, through the pre-print dialog, for a date range, the
' kind of hours (registered or taught) and the teacher scope, then exports extra hours for those
' teachers as an XLSX file. EB207 builds the subject planning report in one of two ways. It builds
' one page for a course, taken from the session, or it opens a dialog and adds one page per
' selected class in a background task. In both classes `Print(send)` stores the send flag before
' the click flow runs, and `_pdf` receives whatever the final publish call returns.
Imports InovarServices
Imports InovarServices.AtividadesExtra
Imports InovarMais.Core.Shared
Imports Telerik.Reporting
Imports Gizmox.WebGUI.Forms
Imports Relatorios.Alunos
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarServices.GLOBAL_.ConteudosProgramaticos

Public Class EB233
    Inherits ButtonTelerik_v2
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Key of the hours-type combo; the same value is set as the combo's Id in Print and read back
    ''' in Imprime, so both must stay equal.
    ''' </summary>
    Private Const IdComboTipo As String = "EB233_Tipo"
    ''' <summary>
    ''' Defaults to True for button clicks; Print(send) overwrites it before the dialog opens, and
    ''' Imprime passes it to Publish.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by Publish at the end of Imprime; it stays Nothing until a run
    ''' completes.
    ''' </summary>
    Private _pdf() As Byte

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The button is shown only when SubSistema.TemPessoal is true.
        Visible = SubSistema.TemPessoal
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB233")
        ButtonToolTip = "Horas Extraordinárias"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, MyBase.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Entry point used through IAmReportButton: it records whether to send, then runs the same
    ''' dialog flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False and only Professor is switched on, so callers
    ''' see a map with one True entry.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(e) = False
            Next

            d(ReportDataNeeded.Professor) = True

            Return d
        End Get
    End Property

    ''' <summary>
    ''' Each combo item is a Tuple(Of Boolean, String): Item2 is shown and Item1 is the value.
    ''' "Lecionadas" carries True, which Imprime turns into apenasLecionadas. The dialog requires a
    ''' choice, offers a start/end date pair and an all-teachers option, and calls Imprime with the
    ''' result.
    ''' </summary>
    Private Sub Print()
        Dim configTipo As New PreImpressao_ComboGenerica.Config
        Dim dados As New List(Of Tuple(Of Boolean, String))(
            {
            Tuple.Create(Of Boolean, String)(False, "Registadas"),
            Tuple.Create(Of Boolean, String)(True, "Lecionadas")
            }
        )
        configTipo.Dados = dados
        configTipo.DisplayField = "Item2"
        configTipo.ValueField = "Item1"
        configTipo.TituloSeccao = "Horas a exportar:"
        configTipo.TemQueSeleccionarItem = True
        configTipo.Id = IdComboTipo


        PrePrint.Open(AddressOf Imprime,
                                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DataInicio_DataTermo, {}),
                                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComboGenerica, {configTipo}),
                                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TodosDocentes, {})
                                      )
    End Sub

    ''' <summary>
    ''' The teacher comes from the session report; an FK_Professor of 0 gives an empty list, which
    ''' Imprime treats as no teacher chosen.
    ''' </summary>
    Private Function DaIdsProfessorSelecionados() As List(Of Integer)
        Dim sh As SessionHelper = SessionHelper.GetFromSession
        If sh.Report.FK_Professor <> 0 Then
            Return New List(Of Integer) From {sh.Report.FK_Professor}
        Else
            Return New List(Of Integer)
        End If
    End Function

    ''' <summary>
    ''' Example: choosing "Lecionadas" gives the tuple (True, "Lecionadas"), so apenasLecionadas is
    ''' True. Both dates are cut to their Date part, so any time of day is dropped before the
    ''' service calls.
    ''' </summary>
    Private Sub Imprime(opcoes As PrePrintDTO)
        Dim configTipo = DirectCast(opcoes.SelectedItemComboGenerica(IdComboTipo), Tuple(Of Boolean, String))
        Dim dataIni As Date = opcoes.DataInicio.Date
        Dim dataFim As Date = opcoes.DataTermo.Date
        Dim apenasLecionadas As Boolean = configTipo.Item1
        Dim idsProf As List(Of Integer)
        ' With all teachers chosen, the ids come from the teachers that have extra hours in the
        ' period; only the single-teacher branch checks for an empty list and stops with a
        ' warning.
        If opcoes.TodosDocentes() Then
            idsProf = Pessoal.ImportacaoHorasExtraService.GetIdsProfessorComHorasExtraPorPeriodo(dataIni, dataFim)
        Else
            idsProf = DaIdsProfessorSelecionados()
            If Not idsProf.Any() Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente)
                Return
            End If
        End If

        ' The wait cursor covers only the export call and is reset once the content has been
        ' added.
        Cursor = Cursors.WaitCursor

        Dim svc As Pessoal.ExportacaoHorasExtraService

        svc = New Pessoal.ExportacaoHorasExtraService

        AddContent(svc.Print(idsProf, dataIni, dataFim, apenasLecionadas))

        Cursor = Cursors.Default

        ' The workbook is published as XLSX, and the returned bytes are kept in _pdf for the PDF
        ' property.
        _pdf = Publish(_send, DownloadContentType.XLSX, ".xlsx")
    End Sub

End Class

Public Class EB207
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Set only by the constructor that takes fromCursos; the parameterless constructor leaves it
    ''' False, so Print takes the class path.
    ''' </summary>
    Private myFromCursos As Boolean

    Sub New(fromCursos As Boolean)
        MyBase.New
        ButtonText = "EB207"
        ButtonToolTip = "Planificação das disciplinas"
        myFromCursos = fromCursos
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Sub New()
        MyBase.New
        ButtonText = "EB207"
        ButtonToolTip = "Planificação das disciplinas"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private _send As Boolean = True
    Private _pdf() As Byte
    ''' <summary>
    ''' The format must be set before AddPage and SendReport run. The course path fixes it to
    ''' PDF_DOC, and the class path copies it from the dialog.
    ''' </summary>
    Private _tipo As DownloadContentType

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Marks only Turma and Turmas as needed; every other ReportDataNeeded value is False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(e) = False
            Next

            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Turmas) = True

            Return d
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
            ' ButtonText ("EB207" from both constructors) also serves as the file name in
            ' SendReport.
            Return ButtonText
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' The course path builds the report right away, with TodasAsDisciplinas False, and publishes
    ''' it with no dialog. The class path needs a selected class (FK_Turma other than 0), then opens
    ''' the dialog with format and all-subjects options.
    ''' </summary>
    Public Sub Print()

        If myFromCursos Then

            Dim sh = SessionHelper.GetFromSession
            Dim myDades As New MyData With {
                  .Aplicacao = AppItem.Profissional,
                  .AnoLetivo = sh.AnoLectivo.Inteiro,
                  .AnoLetivoTexto = sh.AnoLectivo.Texto,
                  .IDRelatorio = "EB207",
                  .TodasAsDisciplinas = False,
                  .IdDisciplina = sh.Report.FK_Disciplina,
                  .IdGrupo = sh.Report.FK_GrupoOpcaoDisciplinar,
                  .IdTipo = sh.Report.IdTipoDisciplina
                }

            _tipo = DownloadContentType.PDF_DOC

            AddPage(Me.GenerateRptCurso(myDades), _tipo, False)
            SendReport()
            Return
        End If

        If SessionHelper.GetFromSession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' AddressOf Print here binds to the overload that takes a PrePrintDTO, which is the one
        ' the dialog calls back.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.TodasDisciplinas)
    End Sub

    ''' <summary>
    ''' Takes the chosen format and the all-subjects flag from the dialog; the subject, group and
    ''' type filter values still come from the session report.
    ''' </summary>
    Private Sub Print(conf As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        _tipo = conf.Formato
        Dim libro As New ReportBook

        Dim myDades As New MyData With {
              .Aplicacao = AppItem.Profissional,
              .AnoLetivo = sh.AnoLectivo.Inteiro,
              .AnoLetivoTexto = sh.AnoLectivo.Texto,
              .IDRelatorio = "EB207",
              .TodasAsDisciplinas = conf.TodasDisciplinasDaTurma,
              .IdDisciplina = sh.Report.FK_Disciplina,
              .IdGrupo = sh.Report.FK_GrupoOpcaoDisciplinar,
              .IdTipo = sh.Report.IdTipoDisciplina
            }

        ' A multi-class selection wins over the single class. Example: Turmas keys {12, 15} give
        ' IdsTurmas {12, 15}; an empty Turmas gives {FK_Turma}.
        If sh.Report.Turmas.Count > 0 Then
            myDades.IdsTurmas = sh.Report.Turmas.Keys.ToList
        Else
            myDades.IdsTurmas = New List(Of Integer) From {sh.Report.FK_Turma}

        End If


        ' Page generation runs inside an ASyncTask, with SendReport handed to it instead of being
        ' called here, so publishing is tied to that task.
        Dim myTask As New ASyncTask(300, "", Nothing)
        myTask.Run(AddressOf PrintMassiveData, myDades, AddressOf SendReport)

    End Sub

    ''' <summary>
    ''' One MyData instance is reused: IdTurma is overwritten on each pass and read by
    ''' GeneratePorTurma before the next pass. Pages are added in IdsTurmas order.
    ''' </summary>
    Private Sub PrintMassiveData(param As Object)
        Dim myDades As MyData = DirectCast(param, MyData)

        For Each i As Integer In myDades.IdsTurmas
            myDades.IdTurma = i
            Me.GeneratePorTurma(myDades)
        Next

    End Sub


    ''' <summary>
    ''' Stores the class name with its year in conf, so the report header shows it, then adds the
    ''' class's page in the chosen format.
    ''' </summary>
    Private Sub GeneratePorTurma(conf As MyData)
        Dim svc As New InovarServices.EnsinoBasico.TurmaService
        conf.NomeTurma = svc.DaNomeTurmaComAno(conf.IdTurma)

        AddPage(Me.GenerateRpt(conf), _tipo, False)

    End Sub

    ''' <summary>
    ''' Publishes all pages added so far as one file, named after NomeReduzidoRelatorio, in the
    ''' format held in _tipo.
    ''' </summary>
    Private Sub SendReport()
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio, False)
    End Sub

    ''' <summary>
    ''' Lists the curriculum subjects of the session's course for the school year. It keeps only
    ''' those with MostrarNaPauta set and adds one entry per subject, each holding that subject's
    ''' planned contents.
    ''' </summary>
    Private Function GenerateRptCurso(dados As MyData) As Report
        Dim CurriculosService As New CurriculosService
        Dim IdCurso As Integer = SessionHelper.GetFromSession.Report.Curso_Id

        Dim disciplinas As List(Of DALDTOs.DTODisciplinasDoAnoDoCurriculo) = CurriculosService.DaListaDisciplinasPorAnoDoCurriculo(IdCurso, dados.AnoLetivo, True, False)

        Dim myRetorno As New List(Of Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas.Dados)
        Dim construtor As New EB207_PlanificacaoDasDisciplinas.Construtor With {.AnoLetivo = dados.AnoLetivoTexto,
                                                                               .IDRelatorio = dados.IDRelatorio,
                                                                               .NomeTurma = dados.NomeTurma}


        Dim relatorio As New EB207_PlanificacaoDasDisciplinas(construtor)

        ' Subjects are grouped by school year, then by their order within the curriculum. Example:
        ' year 10 subjects with order 1 and 2 come before any year 11 subject.
        For Each i In disciplinas.OrderBy(Function(x) x.FK_Ano).ThenBy(Function(x) x.OrdemDisciplina)
            If i.MostrarNaPauta Then
                ' The year's name is looked up once per subject; First expects the service to
                ' return an entry for that year.
                Dim ano = New InovarServices.GLOBAL_.UtilService().DaListaNomeAnoEscolar(New List(Of Integer) From {i.FK_Ano}).First.Value

                Dim myDadosCurso As New EB207_PlanificacaoDasDisciplinas.Dados
                ' The label joins the year's short name, three spaces, the subject name and its
                ' group.
                myDadosCurso.Disciplina = $"{ano.NomeAbreviadoParaTurma}   {i.NomeDisciplina} {i.GrupoOpcaoDisciplinar}"
                myDadosCurso.Modulo = If(dados.Aplicacao = AppItem.Profissional, "", "TODO")

                Dim planConte = ConteudosProgramaticos.
                    PlanificacaoConteudosService.
                    DaPlanificacaoDisciplina(IdCurso,
                                             i.FK_Ano,
                                             i.PK_Disciplina,
                                             i.FK_GrupoOpcaoDisciplinar,
                                             i.FK_TipoDisciplina,
                                             0,
                                             dados.AnoLetivo, dados.Aplicacao)

                ' Each planning row gives the content/sub-content text, its total of summaries as
                ' periods to teach, and its order number.
                myDadosCurso.Planificacoes = planConte.Select(Function(p) New EB207_PlanificacaoDasDisciplinas.Dados.Planificacao() With {
                                                              .ConteudoProgramatico = p.GetConteudoSubConteudo,
                                                              .NumeroTemposALecionar = p.TotalSumarios,
                                                              .OrdemDeLecionacao = p.NumeroOrdem}).ToList

                myRetorno.Add(myDadosCurso)
            End If
        Next

        relatorio.SetToReport(myRetorno)


        Return relatorio
    End Function

    ''' <summary>
    ''' Lists the subjects of one class. With TodasAsDisciplinas off, only the subject matching the
    ''' session's discipline, group and type, all three equal, is kept. Example: IdDisciplina 5,
    ''' IdGrupo 0 and IdTipo 1 keep only a subject with exactly those three values.
    ''' </summary>
    Private Function GenerateRpt(dados As MyData) As Report

        Dim oTurmaService As New TurmaServiceNovoLayout
        Dim disciplinas As List(Of DALDTOs.DTODisciplina) = oTurmaService.DaListaDeDisciplinasNaTurma(dados.IdTurma, Not dados.TodasAsDisciplinas, True)


        Dim plan = PlanificacaoConteudosService.DaCursoEAnoDaTurma(dados.IdTurma, dados.Aplicacao)

        Dim myRetorno As New List(Of Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas.Dados)
        Dim construtor As New EB207_PlanificacaoDasDisciplinas.Construtor With {.AnoLetivo = dados.AnoLetivoTexto,
                                                                               .IDRelatorio = dados.IDRelatorio,
                                                                               .NomeTurma = dados.NomeTurma}
        Dim relatorio As New EB207_PlanificacaoDasDisciplinas(construtor)

        For Each i In disciplinas

            If dados.TodasAsDisciplinas OrElse (
                i.Pk_Disciplina = dados.IdDisciplina AndAlso
                                                     i.Fk_GrupoOpcaoDisciplinar = dados.IdGrupo AndAlso
                                                     i.FK_TipoDisciplina = dados.IdTipo
                                                 ) Then
                Dim nome = i.NomeExtenso

                Dim myDados As New EB207_PlanificacaoDasDisciplinas.Dados
                myDados.Disciplina = nome

                myDados.Modulo = If(dados.Aplicacao = AppItem.Profissional, "", "TODO")

                Dim planConte = PlanificacaoConteudosService.
                    DaPlanificacaoDisciplinaTurma(dados.IdTurma,
                                                  i.Pk_Disciplina,
                                                  i.Fk_GrupoOpcaoDisciplinar,
                                                  i.FK_TipoDisciplina,
                                                  i.FK_MatrizModuloVocacional,
                                                  dados.AnoLetivo,
                                                  dados.Aplicacao)

                myDados.Planificacoes = planConte.Select(Function(p) New EB207_PlanificacaoDasDisciplinas.Dados.Planificacao() With {
                                                              .ConteudoProgramatico = p.GetConteudoSubConteudo,
                                                              .NumeroTemposALecionar = p.TotalSumarios,
                                                              .OrdemDeLecionacao = p.NumeroOrdem}).ToList

                myRetorno.Add(myDados)
            End If

        Next

        relatorio.SetToReport(myRetorno)

        Return relatorio
    End Function

    ''' <summary>
    ''' Carries session and dialog choices to the page generators; IdTurma and NomeTurma change per
    ''' class during PrintMassiveData.
    ''' </summary>
    Private Class MyData

        Public Property IdsTurmas As List(Of Integer)
        Public Property IdTurma As Integer
        Public Property AnoLetivo As Integer

        Public Property AnoLetivoTexto As String

        Public Property IDRelatorio As String

        Public Property NomeTurma As String

        Public Property TodasAsDisciplinas As Boolean
        Public Property Aplicacao As AppItem
        Public Property IdDisciplina As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer

    End Class

    ''' <summary>
    ''' Builds the same rows as GenerateRpt for one class without using the session. Every subject
    ''' the service returns gets a row, since no discipline, group or type filter is applied.
    ''' </summary>
    Public Shared Function GetDataSource(idTurma As Integer, todasAsDisciplinas As Boolean, anoLetivo As Integer, app As AppItem) As List(Of EB207_PlanificacaoDasDisciplinas.Dados)

        Dim oTurmaService As New TurmaServiceNovoLayout

        Dim disciplinas As List(Of DALDTOs.DTODisciplina) = oTurmaService.DaListaDeDisciplinasNaTurma(idTurma, Not todasAsDisciplinas, True)

        Dim myRetorno As New List(Of EB207_PlanificacaoDasDisciplinas.Dados)

        For Each i In disciplinas

            Dim myDados As New EB207_PlanificacaoDasDisciplinas.Dados

            myDados.Disciplina = i.NomeExtenso
            myDados.Modulo = If(app = AppItem.Profissional, "", "TODO")
            Dim planConte = PlanificacaoConteudosService.
                DaPlanificacaoDisciplinaTurma(idTurma, i.Pk_Disciplina, i.Fk_GrupoOpcaoDisciplinar, i.FK_TipoDisciplina, i.FK_MatrizModuloVocacional, anoLetivo, app)

            myDados.Planificacoes = planConte.Select(Function(p) New EB207_PlanificacaoDasDisciplinas.Dados.Planificacao() With {
                                                              .ConteudoProgramatico = p.GetConteudoSubConteudo,
                                                              .NumeroTemposALecionar = p.TotalSumarios,
                                                              .OrdemDeLecionacao = p.NumeroOrdem}).ToList

            myRetorno.Add(myDados)

        Next

        Return myRetorno
    End Function


End Class
