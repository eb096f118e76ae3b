' Report button that prints, for a class and one or all of its disciplines, which students have
' each accommodation measure. Print() checks that a class and a discipline are selected, then
' opens the pre-print dialog with Print(conf) as its callback. Print(conf) packs the choices into
' a MyData object. It then runs PrintMassiveData in an ASyncTask and calls SendReport once that
' work is done. PrintMassiveData adds pages of up to 27 students per discipline through
' GenerateRpts and GenerateRpt. SendReport publishes those pages into _pdf, and the format in
' _tipo is shared by every step after the dialog.
Imports DL54
Imports InovarMais.Core.Shared
Imports Relatorios.Alunos
Imports System.Linq
Imports InovarServices


Public Class EB209b
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Starts True, so the parameterless Print path sends unless Print(send) set it earlier; the
    ''' value then stays for later calls.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Filled only by SendReport, so it stays Nothing until the background task has finished.
    ''' </summary>
    Dim _pdf As Byte()
    ''' <summary>
    ''' Set from the dialog's format in Print(conf) and read later by AddPage and SendReport, so
    ''' those calls must come after the dialog.
    ''' </summary>
    Dim _tipo As DownloadContentType

    Private _isProfissional As Boolean
    ''' <summary>
    ''' When True, the pre-print dialog also offers the option of printing every discipline of the
    ''' class.
    ''' </summary>
    Private _permiteTodasDisciplinas As Boolean = False


    Public ReadOnly Property [PDF] As Byte() Implements IAmReportButton.PDF
        Get 
            Return _pdf
        End Get 
    End Property

    Public Sub New(isProfissional As Boolean, permiteTodasDisciplinas As Boolean)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString, "EB209b")
        ButtonToolTip = "DL 54: Sub-medidas (disciplina)"
        _permiteTodasDisciplinas = permiteTodasDisciplinas
        _isProfissional = isProfissional
        SetActionToPrintClick(AddressOf Print)
    End Sub

        ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
            Get
                Dim rv As New Dictionary(Of ReportDataNeeded, Boolean)

                ' Every enum value gets a key set to False first, so the dictionary is complete;
                ' only Turma and Disciplina are switched on below.
                For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                    rv(item) = False
                Next

                rv.Item(ReportDataNeeded.Turma) = True
                rv.Item(ReportDataNeeded.Disciplina) = True 'Obrigatório haver uma selecionada!

                Return rv
            End Get
        End Property

        ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
            Get
                Return {}
            End Get
        End Property

        ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
            Get
                Return ButtonToolTip
            End Get
        End Property

        ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
            Get
                Return ButtonText
            End Get
        End Property

    ''' <summary>
    ''' Stores the send flag and then takes the same checks and dialog path; the flag is read only
    ''' when SendReport publishes.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Sub Print()
        Dim sessHlp As SessionHelper = SessionHelper.GetFromSession

        ' With no class selected, the method warns and stops before any dialog opens.
        If sessHlp.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' A discipline id of 0 is treated as no discipline selected, so the dialog is never
        ' reached.
        If UiExtensions.IsIn(0, {sessHlp.Report.FK_Disciplina}) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouADisciplina)
            Return
        End If

        If _permiteTodasDisciplinas Then
            ' The private Print(conf) overload is passed as the callback that the dialog invokes
            ' with the chosen options.
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.TodasDisciplinas, PrePrint.Opcao.PDF_DOC_Excel)
        Else
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
        End If

    End Sub

    ''' <summary>
    ''' The discipline list becomes either every discipline of the class or only the selected one.
    ''' </summary>
    Private Sub Print(conf As PrePrintDTO)
        Dim sessHlp As SessionHelper = SessionHelper.GetFromSession
        Dim appHlp As ApplicationHelper = ApplicationHelper.GetFromApplication

        _tipo = conf.Formato

        Dim aplicacao As AppItem = AppItem.EnsinoBasico
        Dim nomeTurma As String = ""

        If _isProfissional Then
            aplicacao = AppItem.EnsinoProfissional
            nomeTurma = (New InovarProfissionalDAL.DAL.TurmaService).DaNomeDaTurma(sessHlp.Report.FK_Turma, False)
        Else
            nomeTurma = (New InovarServices.EnsinoBasico.TurmaService).DaNomeTurmaComAno(sessHlp.Report.FK_Turma, " ", "")
        End If

        Dim data = New MyData() With {
                .Aplicacao = aplicacao,
                .AnoLetivo = sessHlp.AnoLectivo.Inteiro,
                .AnoLetivoTexto = sessHlp.AnoLectivo.Texto,
                .IDRelatorio = ButtonText,
                .IdTurma = sessHlp.Report.FK_Turma,
                .NomeTurma = nomeTurma,
                .NumPautaTurmaProcesso = appHlp.Config.NumPautaTurmaProcesso,
                .OrdenarAlfa = appHlp.Config.OrdenarPautaAlfabeticamente
            }

        ' Starts empty so that the single-discipline branch can Add to it; the all-disciplines
        ' branch replaces it.
        data.Disciplinas = New List(Of DL54_DisciplinaComNome)()

        If conf.TodasDisciplinasDaTurma Then
            data.Disciplinas = DL54_Service_PorAplicacao.GetDisciplinasTurma(aplicacao, sessHlp.Report.FK_Turma)
        Else
            ' The component id comes from the session's discipline type, except in the
            ' professional case, where the offer turn supplies it.
            Dim idComponente As Integer = sessHlp.Report.IdTipoDisciplina
            If _isProfissional Then
                idComponente = (New InovarProfissionalDAL.DAL.CursoService).DaIDComponenteFormacaoPelaOfertaTurno(sessHlp.Report.FK_OfertaTurno)
            End If

            ' The selected discipline's name fills all three name arguments.
            data.Disciplinas.Add(New DL54_DisciplinaComNome(sessHlp.Report.FK_Disciplina,
                    sessHlp.Report.FK_GrupoOpcaoDisciplinar,
                    idComponente,
                    sessHlp.Report.Reporting_Nome_Disciplina,
                    sessHlp.Report.Reporting_Nome_Disciplina,
                    sessHlp.Report.Reporting_Nome_Disciplina,
                    sessHlp.Report.IDsOfertaTurnoProfessor))

        End If

        Dim msg As String = ""  'sempre vazio, senão aparece o alerta de saída
        Dim tarefa As New ASyncTask(300, msg, Nothing)

        ' PrintMassiveData receives data as Object; SendReport runs afterwards to publish the
        ' pages it added.
        tarefa.Run(AddressOf PrintMassiveData, data, AddressOf SendReport)
    End Sub

    Private Sub PrintMassiveData(param As Object)
        'DADOS DO PEDIDO
        Dim p As MyData = param

        ' Pages are appended discipline by discipline in list order.
        For Each disc In p.Disciplinas
            GenerateRpts(p, disc)
        Next

    End Sub


    Private Sub SendReport()
        ' Publishes the pages added through AddPage in the format chosen in the dialog.
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio, False)
    End Sub

    Private Sub GenerateRpts(conf As MyData, disciplina As DL54_DisciplinaComNome)
        ' True puts each student's process number in the header columns, otherwise the order
        ' number.
        Dim padraoNumerico As Boolean = conf.NumPautaTurmaProcesso

        Dim alunos As List(Of InovarServices.DALDTOs.DTOAlunoMatriculaSimples) = DL54_Service_PorAplicacao.GetAlunosTurmaDisciplina(conf.Aplicacao, conf.IdTurma, disciplina.Disciplina.Id, disciplina.Disciplina.IdGrupo, disciplina.Disciplina.IdTipo, disciplina.IdsOfertaTurnos)
        ' Runs before paging, so whatever order it leaves in alunos is the order split across
        ' pages.
        Utils.SetStudentsSorted(alunos, Function(x) x.Nome, Function(x) x.NumeroOrdem, Function(x) x.Processo, conf.OrdenarAlfa, conf.NumPautaTurmaProcesso)

        Dim acomodacoes As List(Of AcomodacoesAlunosDisciplinas) = DL54_AcomodacoesAlunoService.GetAcomodacoesTurmaDisciplinaAluno(conf.Aplicacao, conf.IdTurma, disciplina.Disciplina.Id, disciplina.Disciplina.IdGrupo, disciplina.Disciplina.IdTipo)

        ' A discipline without accommodations adds no page, even when it has students.
        If acomodacoes.Any Then
            Dim ctr As New Relatorios.Alunos.EB209b.Construtor With {
            .AnoLetivo = conf.AnoLetivoTexto,
            .NomeDisciplina = disciplina.NomeExtenso,
            .Turma = conf.NomeTurma,
            .IDRelatorio = conf.IDRelatorio
        }

            ' Example: 60 students give i = 0, 27 and 54, so the pages hold 27, 27 and 6 students;
            ' with no students the loop does not run.
            Const numAlunosPorFolha As Integer = 27
            For i As Integer = 0 To alunos.Count - 1 Step numAlunosPorFolha
                ' The report is disposed right after AddPage receives it.
                Using rpt = GenerateRpt(alunos.Skip(i).Take(numAlunosPorFolha).ToList, acomodacoes, ctr, padraoNumerico)
                    AddPage(rpt, _tipo, False)
                End Using
            Next

        End If
    End Sub

    ''' <summary>
    ''' Builds one page: the header columns Aluno1 to AlunoN name the page's students, and each row
    ''' is one accommodation with an X per student who has it.
    ''' </summary>
    Private Function GenerateRpt(alunos As List(Of InovarServices.DALDTOs.DTOAlunoMatriculaSimples), acomodacoes As List(Of AcomodacoesAlunosDisciplinas), ctr As Relatorios.Alunos.EB209b.Construtor, NumPautaTurmaProcesso As Boolean) As Telerik.Reporting.Report

        Dim uService As New InovarServices.GLOBAL_.UtilService

        Dim rpt As New Relatorios.Alunos.EB209b(ctr)

        Dim hdr As New Relatorios.Alunos.EB209b.Cabecalho
        'substituir dados das entidades no cabeçalho
        Dim diccionarioHdr As New Dictionary(Of String, Object)
        Dim nAlunos = alunos.Count

        For nAluno As Integer = 1 To nAlunos
            ' The keys are 1-based while the list is 0-based, so key Aluno1 holds alunos(0).
            diccionarioHdr("Aluno" & nAluno) = If(NumPautaTurmaProcesso, CStr(alunos(nAluno - 1).Processo), CStr(alunos(nAluno - 1).NumeroOrdem))
        Next
        ' On a short last page only keys up to AlunoN are filled; any further header columns keep
        ' what the new Cabecalho holds.
        uService.SetValuesOfDictionaryTo(diccionarioHdr, hdr)
        rpt.setToCabecalho(hdr)

        'preencher o report com os dados dos alunos
        Dim dados As New List(Of Relatorios.Alunos.EB209b.Dados)

        ' DefaultOrder fixes the order of the rows.
        For Each a In DL54.AcomodacoesAlunosDisciplinas.DefaultOrder(acomodacoes)
            Dim raw As New Relatorios.Alunos.EB209b.Dados
            Dim total = 0
            Dim dicionario As New Dictionary(Of String, Object)


            For nAluno As Integer = 1 To nAlunos
                ' A student is marked when any discipline entry of the accommodation lists their
                ' IdAluno; for example, 3 marked students of 27 give Total 3, counted for this
                ' page only.
                If a.DisciplinaAlunos.Any(Function(x) x.IdsAlunos.Contains(alunos(nAluno - 1).IdAluno)) Then
                    dicionario("Aluno" & nAluno) = "X"
                    total += 1
                Else
                    dicionario("Aluno" & nAluno) = ""
                End If
            Next

            uService.SetValuesOfDictionaryTo(dicionario, raw)
            raw.GrupoMedida = a.NomeMedida
            raw.Grupo = a.Acomodacao.Categoria.Descricao
            raw.Acomodacao = a.Acomodacao.Descricao
            raw.Total = total

            dados.Add(raw)
        Next
        rpt.setToReport(dados)

        Return rpt
    End Function

    ''' <summary>
    ''' Carries the request from Print(conf) to the background task, which receives it as Object.
    ''' </summary>
    Private Class MyData
        Public Property Disciplinas As List(Of DL54_DisciplinaComNome)
        Public Property IdTurma As Integer
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property IDRelatorio As String
        Public Property NomeTurma As String
        Public Property Aplicacao As AppItem
        Public Property NumPautaTurmaProcesso As Boolean
        Public Property OrdenarAlfa As Boolean
    End Class
End Class
