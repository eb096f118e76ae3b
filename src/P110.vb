' Builds a class grade sheet for one or more classes and produces it as PDF, Word or Excel through
' the inherited report button. The constructor hooks the parameterless Print to the button click.
' Print copies school, session and configuration values into private fields, then opens an options
' dialog whose confirm callback is ConfiguraImpressao. That callback picks the output format,
' collects the class IDs and starts an async task. The task (ImprimirMapa) adds pages per class
' through GeraPDF_Principal and, optionally, GeraPDF_ModulosUFCD, and MostrarPDFGerado then
' publishes the file or shows the error, so the fields must be filled in that order.
Imports Telerik.Reporting
Imports InovarMais.Core
Imports System.Drawing
Imports Relatorios.Common

Public Class P110
       Inherits ButtonReport_Profissional_Telerik
       Implements IAmReportButton

#Region "Propriedades Report"

       ''' <summary>
       ''' The button text is resolved by the school service from the menu name, with the report
       ''' code passed as both fallback arguments. The click is wired to the private Print, so a
       ''' click and the interface Print(send) run the same flow.
       ''' </summary>
       Public Sub New(nomeMenu As String, VeioDoMenuRelatorios As Boolean)
           Me.NomeOriginalBotao = "P110"

           'Alterar Nomes
           Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
           Me.ButtonToolTip = "Pauta de Classificações"
           Me._VeioDoMenuRelatorios = VeioDoMenuRelatorios
           Me.SetActionToPrintClick(AddressOf Print)
       End Sub
       ''' <summary>
       ''' Defaults to True for a plain click. Print(send) overwrites it, and MostrarPDFGerado
       ''' forwards it to PublishWithFileName.
       ''' </summary>
       Private _send As Boolean = True
       ''' <summary>
       ''' Set only by MostrarPDFGerado when the run ended without an error. A failed or cancelled
       ''' run leaves the previous value in place.
       ''' </summary>
       Private _pdf As Byte()
       ''' <summary>
       ''' Decides in ConfiguraImpressao whether the class list comes from the reports-menu
       ''' selection in the session or from the current class. Print passes its negation to the
       ''' dialog's PopulateForm.
       ''' </summary>
       Private _VeioDoMenuRelatorios As Boolean = False

       ''' <summary>
       ''' Stores the send flag first, because MostrarPDFGerado reads it at the very end of the
       ''' chain that Print starts.
       ''' </summary>
       Public Sub Print(send As Boolean) Implements IAmReportButton.Print
           Me._send = send
           Me.Print()
       End Sub

       ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
           Get
               Return Me.ButtonToolTip
           End Get
       End Property

       ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
           Get
               Return Me.ButtonText
           End Get
       End Property

       ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
           Get
               ' Every enum value is first added as False so the dictionary holds a key for each
               ' one. Only the two class entries are then switched on.
               Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
               For Each ITEM As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                   dict(ITEM) = False
               Next
               dict(ReportDataNeeded.Turma) = True
               dict(ReportDataNeeded.Turmas) = True
               Return dict
           End Get
       End Property

       ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
           Get
               ' A single teaching level is declared for this report.
               Return {InovarServices.EnsinoBasico.NivelEnsino.Prof2023}
           End Get
       End Property


       ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
           Get
               Return Me._pdf
           End Get
       End Property

#End Region
       ''' <summary>
       ''' The service instances belong to the button and are reused for every class processed in a
       ''' run.
       ''' </summary>
       Private sImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
       Private sImp2 As New InovarProfissionalDAL.DAL.ImpressoesServiceNew2
       Private sTurma As New InovarProfissionalDAL.DAL.TurmaService
       Private sCurso As New InovarProfissionalDAL.DAL.CursoService

       ''' <summary>
       ''' Reset in Print and filled in ConfiguraImpressao. Each ID produces one main page, plus a
       ''' module page when modules are included.
       ''' </summary>
       Private _LTurmas As New List(Of Integer)
       Private _IDDaEscola As Integer = 0
       Private _Periodo As String = ""

       Private _AnoLectivoInteiro As Integer = 0
       Private _LogotiposRelatoriosDataTable As New DataTable
       Private _EscolaNomeEscolaImpressao As String = ""
       Private _EscolaNomeCargoOrgaoGestao As String = ""

       Private _NumPautaTurmaProcesso As Boolean = False
       Private _OrdemPautaAlfabetica As Boolean = False
       Private _AnoLectivoTexto As String = ""
       Private _LicenciadoNosRelatorios As String = ""
       Private _NomeEmpresaNosRelatorios As String = ""

       Private _MostraLicencaNosRelatorios As Boolean = False

       ''' <summary>
       ''' Holds the default Date value until Print sets it from the active period. A period value
       ''' outside 1 to 3 leaves whatever the field held before.
       ''' </summary>
       Private _DataFimFaltas As Date = Nothing


       ''' <summary>
       ''' An empty value means success. ImprimirMapa stores the exception text here, and
       ''' MostrarPDFGerado checks it before publishing.
       ''' </summary>
       Private _ErroBarraProgresso As String = ""
       Private _ListaPDF As New List(Of System.IO.Stream)
       Private _ImpWord As Boolean = False
       Private _ImpExcel As Boolean = False
	''' <summary>
	''' Print replaces this label for schools whose NIF is in the business-context list. It is
	''' passed to both page builders.
	''' </summary>
	Private _TituloDT As String = "O(A) Diretor(a) de Turma:"

       Private _AnoCurricular123 As Boolean = False

       Private _MediaCursoDecLei139 As Boolean = False

       Private _VerificarAverbamentoAnosNaoTerminais As Boolean = False

	Private _SemRegistoFaltas As Boolean = False

       Private _CodigoEscolaMISI As String = ""
       Private _IncluirModulosUFCD As Boolean = False

       ''' <summary>
       ''' Set together with _extensao in ConfiguraImpressao. Both AddPage and PublishWithFileName
       ''' use them, so the format and the extension must match.
       ''' </summary>
       Private _tipoDoc As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.Pdf
       Private _extensao As String = ".pdf"


       Private Sub Print()
		Dim Escola As ApplicationHelperEscola = ApplicationHelper.GetFromApplication.Escola
           Dim AnoLectivo As SessionHelperAnoLectivoProfissional = SessionHelper.GetFromSession.AnoLectivoProfissional
	
		' Both lists are recreated on each run so class IDs from an earlier print are not appended
		' to.
		_LTurmas = New List(Of Integer)
		_ListaPDF = New List(Of IO.Stream)
		_IDDaEscola = Escola.ID
           _AnoLectivoInteiro = AnoLectivo.AnoLectivoInteiro
           _Periodo = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoPeriodoActivoTexto

           _LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable
           _EscolaNomeEscolaImpressao = ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao

           _EscolaNomeCargoOrgaoGestao = ApplicationHelper.GetFromApplication.Escola.TipoOrgaoGestao

           _AnoLectivoTexto = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto

           _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
           _NomeEmpresaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios

           _MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios

           _NumPautaTurmaProcesso = ApplicationHelper.GetFromApplication.Config_profissional.NumPautaTurmaProcesso
           _OrdemPautaAlfabetica = ApplicationHelper.GetFromApplication.Config_profissional.OrdenarPautaAlfabeticamente
           _AnoCurricular123 = ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123
           _CodigoEscolaMISI = ApplicationHelper.GetFromApplication.Escola_Profissional.CodigoMISI
		' The school's NIF is looked up in the list returned by UtilsProfissional, and a match
		' swaps the class director label.
		If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(ApplicationHelper.GetFromApplication.Escola_Profissional.NIF) Then
			_TituloDT = "O(A) Orientador(a) Educativo(a):"
		End If
		' The absence cut-off is the day before the next period begins. For period 1 it is the day
		' before the second period starts. For period 3 it is 31 August of the year after
		' AnoLectivoInteiro, so a value of N gives 31 August of N+1.
		Select Case SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoPeriodoActivo
			Case 1
                   _DataFimFaltas = AnoLectivo.AnoLectivoInicio2Periodo.AddDays(-1)
			Case 2
                   _DataFimFaltas = AnoLectivo.AnoLectivoInicio3Periodo.AddDays(-1)
               Case 3
                   Dim cAno As Integer = AnoLectivo.AnoLectivoInteiro + 1
                   _DataFimFaltas = (New Date(cAno, 8, 31)).Date
		End Select

		' The callback is assigned before ShowDialog, so confirming the dialog calls
		' ConfiguraImpressao with the user's choices.
		Dim jan As New JEscolherDadosP110
           jan.PopulateForm(Not _VeioDoMenuRelatorios)
           jan.PodeImprimir = AddressOf ConfiguraImpressao

           jan.ShowDialog()
       End Sub

       Private Sub ConfiguraImpressao(Todos As Boolean, ImpWord As Boolean, ImpExcel As Boolean,
                                      MediaCursoDecLei139 As Boolean, VerificarAverbamentoAnosNaoTerminais As Boolean, SemRegistoFaltas As Boolean,
                                      IncluirModulosUFCD As Boolean)
           _ImpWord = ImpWord
           _ImpExcel = ImpExcel
           _MediaCursoDecLei139 = MediaCursoDecLei139
           _VerificarAverbamentoAnosNaoTerminais = VerificarAverbamentoAnosNaoTerminais
		_SemRegistoFaltas = SemRegistoFaltas
           _IncluirModulosUFCD = IncluirModulosUFCD

           ' Excel takes precedence when both Excel and Word are ticked. With neither ticked,
           ' the file is a PDF.
           If _ImpExcel Then
               _tipoDoc = InovarMais.Core.Shared.DownloadContentType.Excel
               _extensao = ".xls"
           ElseIf _ImpWord Then
               _tipoDoc = InovarMais.Core.Shared.DownloadContentType.Word
               _extensao = ".doc"
           Else
               _tipoDoc = InovarMais.Core.Shared.DownloadContentType.Pdf
               _extensao = ".pdf"
           End If
           ' From the reports menu, every key of the session's Report.Turmas dictionary becomes a
           ' class to print.
           If _VeioDoMenuRelatorios Then
               For Each t In SessionHelper.GetFromSession.Report.Turmas.Keys.ToList
                   _LTurmas.Add(t)
               Next


           Else
               If Not Todos Then
                   _LTurmas.Add(SessionHelper.GetFromSession.Report.FK_Turma)

               Else
                   Dim lLista = sTurma.DaListaTurmasDisponiveis(_IDDaEscola, _AnoLectivoInteiro, 2, _AnoCurricular123)

                   For Each item In lLista
                       _LTurmas.Add(item.PK_Turma)
                   Next
               End If
           End If
           ' With no class, the user is warned and the task is never started, so _pdf keeps its
           ' previous content.
           If _LTurmas.Count = 0 Then
               MyMsg.W("Não indicou a turma.", "Impressões")
               Exit Sub
           End If


           ' ImprimirMapa does the work and MostrarPDFGerado runs when the task is marked
           ' finished.
           Me.StartAsyncTask(AddressOf ImprimirMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
       End Sub

       ''' <summary>
       ''' Processes the classes in list order and adds every page to the same inherited report. An
       ''' exception stops the remaining classes and leaves only its text for MostrarPDFGerado.
       ''' Finally marks the task as finished whether or not an error occurred.
       ''' </summary>
       Private Sub ImprimirMapa()
           _ErroBarraProgresso = ""
           Try
               For i = 0 To _LTurmas.Count - 1

                   Dim DT As DataTable

                   Dim CursoNome = sCurso.DaNomeCursoPelaTurma(_LTurmas(i))
                   Dim TurmaNome = sTurma.DaNomeDaTurma(_LTurmas(i), _AnoCurricular123)
                   Dim AnosInicioFimCurso = sTurma.DaAnoInicioFimCurso(_LTurmas(i))


                   'Periodo
                   If Global.EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(_AnoLectivoInteiro) Then
                       Dim MH As New MomentosDeAvaliacaoHelper(_LTurmas(i), InovarMais.Core.Shared.AppItem.Profissional)
                       If MH.HasConfig Then
                           _Periodo = MH.GetMomentoAtivo.Designacao
                       End If
                   End If

                   ' The returned collection holds the main table at index 0 and the modules table
                   ' at index 1. The process-number setting is passed inverted.
                   Dim Datas = sImp2.ImprimirMapa110_V2(_IDDaEscola, _LTurmas(i), _DataFimFaltas,
                                                 Not _NumPautaTurmaProcesso,
                                                 _OrdemPautaAlfabetica, _MediaCursoDecLei139,
                                                 _VerificarAverbamentoAnosNaoTerminais, _CodigoEscolaMISI, _IncluirModulosUFCD)
                   DT = Datas(0)

                   Dim DTmod As DataTable

                   ' The main page is added before the module page, so each class's pages stay
                   ' together in the output.
                   GeraPDF_Principal(DT, TurmaNome, CursoNome, AnosInicioFimCurso)

                   ' The modules table is read only when the option is on.
                   If _IncluirModulosUFCD Then
                       DTmod = Datas(1)
                       GeraPDF_ModulosUFCD(DTmod, TurmaNome, CursoNome, AnosInicioFimCurso)
                   End If


               Next
               Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
           Catch ex As Exception
               _ErroBarraProgresso = ex.ToString

           Finally
               Me.SetAsyncTaskAsFinished()
           End Try


       End Sub

       ''' <summary>
       ''' Fills the main page. The subject headers come from the Disciplina1 to Disciplina12
       ''' columns of the first row, and each row becomes one student line. An empty table still
       ''' adds a page with the header data but no subjects or students.
       ''' </summary>
       Private Sub GeraPDF_Principal(DT As DataTable, NomeTurma As String, NomeCurso As String, InicioFimCurso As String)

           Dim Classe As New Relatorios.Profissional.P110_2022.Construtor
           Classe.NomeCurso = NomeCurso
           Classe.AnoInicioFim = InicioFimCurso
           Classe.NomeTurma = NomeTurma
           Classe.AnoLetivo = _AnoLectivoTexto
           Classe.Periodo = _Periodo
           Classe.CargoDireccao = _EscolaNomeCargoOrgaoGestao
		Classe.TituloDT = _TituloDT
		Classe.MostraLicenciamento = _MostraLicencaNosRelatorios
           Classe.NomeMod = "Mod. P110"

           Dim row As Relatorios.Profissional.P110_2022

           Dim CField As New Relatorios.Profissional.P110_2022.Formula

           ' The header columns are read without a fallback, so a non-empty table must contain all
           ' twelve Disciplina columns.
           If DT.Rows.Count <> 0 Then
               CField.Disciplina1 = DT.Rows(0)("Disciplina1")
               CField.Disciplina2 = DT.Rows(0)("Disciplina2")
               CField.Disciplina3 = DT.Rows(0)("Disciplina3")
               CField.Disciplina4 = DT.Rows(0)("Disciplina4")
               CField.Disciplina5 = DT.Rows(0)("Disciplina5")
               CField.Disciplina6 = DT.Rows(0)("Disciplina6")
               CField.Disciplina7 = DT.Rows(0)("Disciplina7")
               CField.Disciplina8 = DT.Rows(0)("Disciplina8")
               CField.Disciplina9 = DT.Rows(0)("Disciplina9")
               CField.Disciplina10 = DT.Rows(0)("Disciplina10")
               CField.Disciplina11 = DT.Rows(0)("Disciplina11")
               CField.Disciplina12 = DT.Rows(0)("Disciplina12")
               CField.Pagina = 1

               For Each dr As DataRow In DT.Rows
                   Dim d As New Relatorios.Profissional.P110_2022.Dados

                   ' Try is given an empty fallback for number and name and "--" for grades,
                   ' absences and observations. The fourteenth block has no absence field here.
                   d.Numero = dr.Try("Numero", "")
                   d.Nome = dr.Try("Nome", "")
                   d.CF1 = dr.Try("CF1", "--")
                   d.Faltas1 = dr.Try("Faltas1", "--")
                   d.Obs1 = dr.Try("OBS1", "--")
                   d.CF2 = dr.Try("CF2", "--")
                   d.Faltas2 = dr.Try("Faltas2", "--")
                   d.Obs2 = dr.Try("OBS2", "--")
                   d.CF3 = dr.Try("CF3", "--")
                   d.Faltas3 = dr.Try("Faltas3", "--")
                   d.Obs3 = dr.Try("OBS3", "--")
                   d.CF4 = dr.Try("CF4", "--")
                   d.Faltas4 = dr.Try("Faltas4", "--")
                   d.Obs4 = dr.Try("OBS4", "--")
                   d.CF5 = dr.Try("CF5", "--")
                   d.Faltas5 = dr.Try("Faltas5", "--")
                   d.Obs5 = dr.Try("OBS5", "--")
                   d.CF6 = dr.Try("CF6", "--")
                   d.Faltas6 = dr.Try("Faltas6", "--")
                   d.Obs6 = dr.Try("OBS6", "--")
                   d.CF7 = dr.Try("CF7", "--")
                   d.Faltas7 = dr.Try("Faltas7", "--")
                   d.Obs7 = dr.Try("OBS7", "--")
                   d.CF8 = dr.Try("CF8", "--")
                   d.Faltas8 = dr.Try("Faltas8", "--")
                   d.Obs8 = dr.Try("OBS8", "--")
                   d.CF9 = dr.Try("CF9", "--")
                   d.Faltas9 = dr.Try("Faltas9", "--")
                   d.Obs9 = dr.Try("OBS9", "--")
                   d.CF10 = dr.Try("CF10", "--")
                   d.Faltas10 = dr.Try("Faltas10", "--")
                   d.Obs10 = dr.Try("OBS10", "--")
                   d.CF11 = dr.Try("CF11", "--")
                   d.Faltas11 = dr.Try("Faltas11", "--")
                   d.Obs11 = dr.Try("OBS11", "--")
                   d.CF12 = dr.Try("CF12", "--")
                   d.Faltas12 = dr.Try("Faltas12", "--")
                   d.Obs12 = dr.Try("OBS12", "--")
                   d.CF13 = dr.Try("CF13", "--")
                   d.Faltas13 = dr.Try("Faltas13", "--")
                   d.Obs13 = dr.Try("OBS13", "--")
                   d.CF14 = dr.Try("CF14", "--")
                   d.Obs14 = dr.Try("OBS14", "--")

                   ' The final columns (PAP_CF, PAP_OBS, CFC and SitFinal) are read with the same
                   ' "--" fallback.
                   d.PAP_CF = dr.Try("PAP_CF", "--")
                   d.PAP_OBS = dr.Try("PAP_OBS", "--")
                   d.CFC = dr.Try("CFC", "--")
                   d.SITFINAL = dr.Try("SitFinal", "--")

                   CField.Dados.Add(d)
               Next

           End If

           ' The second constructor argument is the negation of the no-absence option, so ticking
           ' that option passes False.
           row = New Relatorios.Profissional.P110_2022(Classe, Not _SemRegistoFaltas)
           row.AddRow(CField)
           row.SetToReport()

           ' The page is added in the format chosen in ConfiguraImpressao.
           MyBase.AddPage(row, _tipoDoc, False)
       End Sub

       ''' <summary>
       ''' Fills the module pages. Rows are grouped by their Pagina column, and each distinct value
       ''' becomes one Formula with its own module headers, taken from the first row of that page,
       ''' and student lines. All pages go into one report object added with a single AddPage.
       ''' </summary>
       Private Sub GeraPDF_ModulosUFCD(DTMod As DataTable, NomeTurma As String, NomeCurso As String, InicioFimCurso As String)

           Dim Classe As New Relatorios.Profissional.P110_2022_UFCD.Construtor
           Classe.NomeCurso = NomeCurso
           Classe.AnoInicioFim = InicioFimCurso
           Classe.NomeTurma = NomeTurma
           Classe.AnoLetivo = _AnoLectivoTexto
           Classe.Periodo = _Periodo
           Classe.CargoDireccao = _EscolaNomeCargoOrgaoGestao
		Classe.TituloDT = _TituloDT
		Classe.MostraLicenciamento = _MostraLicencaNosRelatorios
           Classe.NomeMod = "Mod. P110"

           Dim ListaCampos As New List(Of Relatorios.Profissional.P110_2022_UFCD.Formula)

           ' For example, Pagina values 2, 1 and 2 give the distinct set {1, 2}. After sorting,
           ' that produces two Formula objects, the first with one student and the second with
           ' two.
           Dim AuxListaMod As List(Of Integer) = DTMod.Distinct("Pagina").ToList
           Dim LinhasMod As DataRow()

           For Each pagina In AuxListaMod.OrderBy(Function(x) x)
               ' The filter text is built by concatenating the integer page number. Because each
               ' value comes from the table itself, the selection holds at least one row.
               LinhasMod = DTMod.Select("Pagina = " & pagina & "")

               Dim CField As New Relatorios.Profissional.P110_2022_UFCD.Formula
               CField.Pagina = pagina

               If LinhasMod.Count() <> 0 Then
                   ' Up to fifteen module headers are read without a fallback, so each page's
                   ' first row must contain the Modulo1 to Modulo15 columns.
                   CField.Modulo1 = LinhasMod(0)("Modulo1")
                   CField.Modulo2 = LinhasMod(0)("Modulo2")
                   CField.Modulo3 = LinhasMod(0)("Modulo3")
                   CField.Modulo4 = LinhasMod(0)("Modulo4")
                   CField.Modulo5 = LinhasMod(0)("Modulo5")
                   CField.Modulo6 = LinhasMod(0)("Modulo6")
                   CField.Modulo7 = LinhasMod(0)("Modulo7")
                   CField.Modulo8 = LinhasMod(0)("Modulo8")
                   CField.Modulo9 = LinhasMod(0)("Modulo9")
                   CField.Modulo10 = LinhasMod(0)("Modulo10")
                   CField.Modulo11 = LinhasMod(0)("Modulo11")
                   CField.Modulo12 = LinhasMod(0)("Modulo12")
                   CField.Modulo13 = LinhasMod(0)("Modulo13")
                   CField.Modulo14 = LinhasMod(0)("Modulo14")
                   CField.Modulo15 = LinhasMod(0)("Modulo15")

                   For Each dr As DataRow In LinhasMod
                       Dim d As New Relatorios.Profissional.P110_2022_UFCD.Dados

                       ' Unlike the main page, each of the fifteen module blocks includes a grade,
                       ' absences and observations.
                       d.Numero = dr.Try("Numero", "")
                       d.Nome = dr.Try("Nome", "")
                       d.CF1 = dr.Try("CF1", "--")
                       d.Faltas1 = dr.Try("Faltas1", "--")
                       d.Obs1 = dr.Try("OBS1", "--")
                       d.CF2 = dr.Try("CF2", "--")
                       d.Faltas2 = dr.Try("Faltas2", "--")
                       d.Obs2 = dr.Try("OBS2", "--")
                       d.CF3 = dr.Try("CF3", "--")
                       d.Faltas3 = dr.Try("Faltas3", "--")
                       d.Obs3 = dr.Try("OBS3", "--")
                       d.CF4 = dr.Try("CF4", "--")
                       d.Faltas4 = dr.Try("Faltas4", "--")
                       d.Obs4 = dr.Try("OBS4", "--")
                       d.CF5 = dr.Try("CF5", "--")
                       d.Faltas5 = dr.Try("Faltas5", "--")
                       d.Obs5 = dr.Try("OBS5", "--")
                       d.CF6 = dr.Try("CF6", "--")
                       d.Faltas6 = dr.Try("Faltas6", "--")
                       d.Obs6 = dr.Try("OBS6", "--")
                       d.CF7 = dr.Try("CF7", "--")
                       d.Faltas7 = dr.Try("Faltas7", "--")
                       d.Obs7 = dr.Try("OBS7", "--")
                       d.CF8 = dr.Try("CF8", "--")
                       d.Faltas8 = dr.Try("Faltas8", "--")
                       d.Obs8 = dr.Try("OBS8", "--")
                       d.CF9 = dr.Try("CF9", "--")
                       d.Faltas9 = dr.Try("Faltas9", "--")
                       d.Obs9 = dr.Try("OBS9", "--")
                       d.CF10 = dr.Try("CF10", "--")
                       d.Faltas10 = dr.Try("Faltas10", "--")
                       d.Obs10 = dr.Try("OBS10", "--")
                       d.CF11 = dr.Try("CF11", "--")
                       d.Faltas11 = dr.Try("Faltas11", "--")
                       d.Obs11 = dr.Try("OBS11", "--")
                       d.CF12 = dr.Try("CF12", "--")
                       d.Faltas12 = dr.Try("Faltas12", "--")
                       d.Obs12 = dr.Try("OBS12", "--")
                       d.CF13 = dr.Try("CF13", "--")
                       d.Faltas13 = dr.Try("Faltas13", "--")
                       d.Obs13 = dr.Try("OBS13", "--")
                       d.CF14 = dr.Try("CF14", "--")
                       d.Faltas14 = dr.Try("Faltas14", "--")
                       d.Obs14 = dr.Try("OBS14", "--")
                       d.CF15 = dr.Try("CF15", "--")
                       d.Faltas15 = dr.Try("Faltas15", "--")
                       d.Obs15 = dr.Try("OBS15", "--")

                       CField.Dados.Add(d)
                   Next

               End If
               ListaCampos.Add(CField)
           Next

           Dim rowMod As Relatorios.Profissional.P110_2022_UFCD
           ' The no-absence option is passed inverted, as on the main page, and AddRows takes
           ' every page at once.
           rowMod = New Relatorios.Profissional.P110_2022_UFCD(Classe, Not _SemRegistoFaltas)
           rowMod.AddRows(ListaCampos)
           rowMod.SetToReport()

           MyBase.AddPage(rowMod, _tipoDoc, False)
       End Sub

       ''' <summary>
       ''' Runs after the async task. A non-blank error text is shown and nothing is published.
       ''' Otherwise the accumulated pages are published under the fixed base name with the chosen
       ''' format and extension, and the send flag is forwarded.
       ''' </summary>
       Private Sub MostrarPDFGerado()
           If Trim(_ErroBarraProgresso) <> "" Then
               MyMsg.Print(_ErroBarraProgresso)
               Exit Sub
           Else
               _pdf = PublishWithFileName(_send, _tipoDoc, _extensao, "Pauta_Classificacoes", False)
           End If
       End Sub


   End Class
