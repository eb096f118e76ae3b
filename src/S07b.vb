' Builds a secondary-level class list report for one class or for several. Print checks that a
' class or a set of classes is chosen in the session and then opens the pre-print options dialog.
' Its callback, Imprime, adds one report page per class through ImprimeMapaES007 and then
' publishes all pages together into the bytes returned by PDF. Print(send) sets _send first, so
' the flag is in place when the callback publishes.
Imports Gizmox.WebGUI.Forms

Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports MembershipRolesProfiles.RGPD

Public Class S07b
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Sets whether the published output is sent. Print(send) sets it before each run, and Imprime
    ''' reads it when publishing.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds the bytes of the last published output. It is Nothing until Imprime has run.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property [PDF] As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        MyBase.New
        ' ButtonText comes from the helper applied to the class's string form and the "S07B" code.
        ' NomeReduzidoRelatorio passes ButtonText back through the same helper.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S07B")
        Me.ButtonToolTip = "Relação de turma, sem repetentes (Secundário)"
        ' The click action always passes True, so a click publishes with sending on.
        Me.SetActionToPrintClick(Sub() Print(True))
    End Sub

#Region "InterfaceImplementation"
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' The flag is stored before the private Print runs, because the publish step that reads it
    ''' happens later, in the dialog callback.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoSecundario}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False, and then only Turma and Turmas are switched
    ''' on. A caller can therefore tell that this report depends on a class selection alone.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(v) = False
            Next

            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Turmas) = True

            Return ret
        End Get
    End Property
#End Region

    Private Sub Print()
        Dim MySession As SessionHelper = SessionHelper.GetFromSession
        ' The warning shows only when both the single class id and the class set are empty. Either
        ' one is enough to continue.
        If MySession.Report.FK_Turma = 0 AndAlso MySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Imprime is passed as the callback and receives the chosen format and the process, age,
        ' shift and abbreviated-name flags.
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.MostraProcesso, PrePrint.Opcao.MostrarIdade, PrePrint.Opcao.ComTurnos, PrePrint.Opcao.NomeAlunoAbreviado)
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim MySession As SessionHelper = SessionHelper.GetFromSession

        'Apanhar Turmas Endenda é um porto de Escolha de Turmas
        If MySession.Report.Turmas.Count > 0 Then
            ' A non-empty class set takes precedence over FK_Turma. For example, with two entries
            ' in Turmas, two class pages are built and FK_Turma is not used.
            For Each kv As KeyValuePair(Of Integer, String) In MySession.Report.Turmas
                ImprimeMapaES007(kv.Key, data.Formato, data.ComProcesso, data.ComIdade, data.ComTurnos, data.NomeAbreviado)
            Next
        Else
            ImprimeMapaES007(MySession.Report.FK_Turma, data.Formato, data.ComProcesso, data.ComIdade, data.ComTurnos, data.NomeAbreviado)
        End If

        ' Publishing runs once, after every class page has been added, so the stored bytes cover
        ' all the classes. The file name comes from NomeReduzidoRelatorio.
        _pdf = PublishWithFileName(_send, data, Me.NomeReduzidoRelatorio)
    End Sub
    ''' <summary>
    ''' Builds one class page in several steps. It gathers the class's disciplines, gets the student
    ''' rows as a DataTable, and fills the header with school, year, class, course and class
    ''' director. It then sets one header label and one enrolled count per discipline column, and
    ''' adds the page in the chosen format.
    ''' </summary>
    Private Sub ImprimeMapaES007(pkTurma As Integer, formato As DownloadContentType, mostraProcesso As Boolean, mostraIdade As Boolean, mostrarTurnos As Boolean, nomeAbreviado As Boolean)
        Dim imprService As New InovarServices.EnsinoSecundario.ImpressoesService
        Dim serviceEscola As New GLOBAL_.EscolaService
        Dim bs As New InovarServices.EnsinoBasico.TurmaService

        Dim turmaService As New InovarServices.EnsinoSecundario.TurmaService
        Dim curriculosService As New InovarServices.EnsinoBasico.CurriculosService
        Dim _utilService As GLOBAL_.UtilService = New Global.InovarServices.GLOBAL_.UtilService()
        Dim MySession = SessionHelper.GetFromSession
        Dim myApp = ApplicationHelper.GetFromApplication
        Dim dr As New InovarServices.EnsinoSecundario.Impressao.S07B
        Dim sbs As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout

        ' This object is loaded only to supply the class's year id to the discipline lookup.
        Dim t As InovarDal.DALENSINOBASICO.Turma = New InovarDal.DALENSINOBASICO.Turma(pkTurma)

        Dim listaDsct As List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario) = turmaService.DaListaDisciplinasTurmaSecundario(pkTurma, t.Fk_Ano)
        'Adiciona Ensino Artítculado
        Dim listaDsctEA As List(Of InovarServices.DALDTOs.DTODisciplinasTurmaSecundario) = imprService.DaListaDisciplinasEnsinoArticuladoDaTurma(pkTurma)
        ' Articulated-teaching disciplines are appended after the regular ones. dr.Listar receives
        ' this combined list, and the loops below number columns 1 to Count in this same order.
        listaDsct.AddRange(listaDsctEA)
        Dim data As DataTable = dr.Listar(pkTurma, listaDsct, MySession.AnoLectivo.Inteiro, myApp.Config.NumPautaTurmaProcesso, myApp.Config.OrdenarPautaAlfabeticamente, mostraProcesso, mostraIdade, mostrarTurnos, nomeAbreviado)
        ' The course lookup is called with a one-element list, and index 1 of this class's entry
        ' is used as the course name.
        Dim strCurso As String = curriculosService.DaIDNomeCursoPelasTurmas(New List(Of Integer) From {pkTurma})(pkTurma)(1)
        Dim pkNivelEnsino As Integer = curriculosService.DaIDNivelEnsinoPelaTurma(pkTurma)
        Dim dtDirector As InovarServices.DALDTOs.DTODirectorTurma = New InovarServices.EnsinoBasico.TurmaService().DaDadosDirectorTurma(pkTurma)
        Dim r As New Relatorios.Alunos.SEC007_SemASESemRep.Relatorio(New Relatorios.Alunos.SEC007.Construtor With {.IDRelatorio = NomeReduzidoRelatorio, .Escola = serviceEscola.DaNomeEscolaPelaTurma(pkTurma), .AnoLetivo = MySession.AnoLectivo.Texto, .Turma = bs.DaDesignacaoTurma(pkTurma), .Curso = strCurso, .DTNome = dtDirector.Nome, .Ano = bs.DaNomeAnoTurma(pkTurma), .CursoEcoFinanciado = sbs.CheckTurmaFinanciadaPOPH(pkTurma)})
        Dim d As New Dictionary(Of String, Object)

        ' Header keys are 1-based, so the first discipline fills NomeDisc1DoCabecalho.
        For i As Integer = 1 To listaDsct.Count
            Dim ds As InovarServices.DALDTOs.DTODisciplinasTurmaSecundario = listaDsct(i - 1)
            'Se tiver opção disciplinar coloua 1 2 ou 3 de forma a diferenciar opções de grupos distintos disciplinares
            Dim opcaoDisc As String = ""
            ' Disciplines in option groups 25, 26 or 43 get the suffix "1", "2" or "3" so that
            ' options from different groups stay distinct. Any other group gets no suffix.
            Select Case ds.FK_GrupoOpcaoDisciplinar
                Case 25
                    opcaoDisc = "1"
                Case 26
                    opcaoDisc = "2"
                Case 43
                    opcaoDisc = "3"
            End Select
            Dim abrv As String = ds.Abreviatura
            ' Discipline ids 13 to 16 replace the stored abbreviation with fixed text before the
            ' suffix is added. For example, id 14 in group 25 gives "FRA1".
            Select Case ds.PK_Disciplina
                Case 13
                    abrv = "ING"
                Case 14
                    abrv = "FRA"
                Case 15
                    abrv = "ALE"
                Case 16
                    abrv = "ESP"
            End Select

            d("NomeDisc{0}DoCabecalho".FormatWith(i)) = abrv + opcaoDisc
        Next

        'Contabiliza alunos matriculados
        Dim stMatriculada() As String = {"X", "M"}
        ' For each column N, this counts the rows whose SituacaoN value is "X" or "M", and a
        ' missing value reads as "" and is not counted. Each counter is seeded with "0", so a
        ' column with no matches still shows 0, but with no rows no counter keys exist. Counts are
        ' kept as strings, so "2" becomes 3 and then "3".
        For Each row As DataRow In data.Rows
            For i As Integer = 1 To listaDsct.Count
                If Not (d.ContainsKey("AlunosMatriculadosDisc" + i.ToString())) Then d("AlunosMatriculadosDisc" + i.ToString()) = "0"
                If (stMatriculada.Contains(row.Try("Situacao" + i.ToString(), ""))) Then
                    d("AlunosMatriculadosDisc" + i.ToString()) = CStr(CInt(d("AlunosMatriculadosDisc" + i.ToString())) + 1)
                End If
            Next
        Next

        Dim f As Relatorios.Alunos.SEC007.Formula.Nota = New Relatorios.Alunos.SEC007.Formula.Nota
        ' Copies the dictionary entries onto f, which then supplies the table header labels and
        ' counts.
        _utilService.SetValuesOfDictionaryTo(d, f)

        ' The steps run in order: data source, header, SetToReport, and then the page is added to
        ' the button's pending pages without publishing.
        r.AddSource(data)
        r.SetCabecalhoDaTabela(f)
        r.SetToReport()
        Me.AddPage(r, formato, False)
    End Sub

End Class
