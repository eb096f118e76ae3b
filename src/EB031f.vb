' Builds the final assessment sheet for equivalence-to-attendance exams, one or more pages per
' selected class. A click runs the parameterless Print, which opens a selection dialog whose
' callback is Imprime. Imprime packs the chosen options with session and application settings into
' MyData and hands ASyncTask two routines: JoinPages with that data, and PrintIt with the print
' settings. JoinPages walks the classes and splits each class's subjects into groups of 16, and
' every group with result rows becomes one page through AddPage. PrintIt publishes and keeps the
' bytes, and reads _send, which Print(send) may have set beforehand.
Imports Relatorios.Alunos
Imports Relatorios.Alunos.EB031_EX_PautaFinal
Imports Relatorios.Alunos.EB031_EX_PautaFinal.Formula
Imports Relatorios.Alunos.EB031_EX_PautaFinal.Sources
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Forms.Office
Imports InovarServices.EnsinoBasico
Imports InovarServices.Semestres
Imports InovarDestaques
Imports InovarMais.Core
Imports InovarMais.Core.Web
Imports EnsinoBasico.Msg
Imports InovarServices

Public Class EB031f
	Inherits ButtonTelerik
	Implements IAmReportButton

#Region "MyData"

	''' <summary>
	''' Carries every option across the asynchronous call, because JoinPages receives only one
	''' Object argument; Imprime always passes Nothing for Disciplinas.
	''' </summary>
	Private Class MyData
		Inherits DTOReport

		Public Property PKs_Turma As List(Of Integer)
		Public Property PK_Turma As Integer
		Public Property NivelEnsino As InovarServices.EnsinoBasico.NivelEnsino
		Public Property Fase As Integer
		Public Property AnoLectivo As Integer
		Public Property AnoLectivoTexto As String
		Public Property Disciplinas As Dictionary(Of Integer, InovarServices.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv)
		Public Property FK_Escola As Integer
		Public Property Escola As String
		Public Property OrdenarPautaAlfabeticamente As Boolean
		Public Property Acores As Boolean
		Public Property FormatoNome As FormatoNomeAluno

		Sub New(pksTurma As List(Of Integer), pkTurma As Integer, NivelEnsino As InovarServices.EnsinoBasico.NivelEnsino, Fase As Integer, AnoLectivo As Integer, AnoLectivoTexto As String, Disciplinas As Dictionary(Of Integer, InovarServices.DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv),
				FK_Escola As Integer, Escola As String, OrdenarPautaAlfabeticamente As Boolean, Acores As Boolean, formatoNome As FormatoNomeAluno)

			Me.PKs_Turma = pksTurma
			Me.PK_Turma = pkTurma
			Me.NivelEnsino = NivelEnsino
			Me.Fase = Fase
			Me.AnoLectivo = AnoLectivo
			Me.AnoLectivoTexto = AnoLectivoTexto
			Me.Disciplinas = Disciplinas
			Me.FK_Escola = FK_Escola
			Me.Escola = Escola
			Me.OrdenarPautaAlfabeticamente = OrdenarPautaAlfabeticamente
			Me.Acores = Acores
			Me.FormatoNome = formatoNome
		End Sub

	End Class

#End Region

	''' <summary>
	''' True by default, so a plain click publishes with sending on; after a call to Print(send),
	''' the field keeps that value for later clicks too.
	''' </summary>
	Private _send As Boolean = True
	Private _pdf As Byte()
	''' <summary>
	''' Holds the bytes from the most recent PrintIt and stays Nothing until one has run.
	''' </summary>
	Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

#Region "Properties"

	Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return Me.ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
		End Get
	End Property

	Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			' Offers the report only for these two teaching levels.
			Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Exame, InovarServices.EnsinoBasico.NivelEnsino.Extraordinário}
		End Get
	End Property

#End Region

#Region "Imprimir"

	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		' Stored in a field because the dialog callback and PrintIt take no send argument.
		_send = send
		Print()
	End Sub

	Private Sub PrintIt(param As Object)
		Dim params = CType(param, PrePrintDTO)

		_pdf = PublishWithFileName(_send, params, NomeReduzidoRelatorio)
	End Sub

#End Region

	''' <summary>
	''' Maps every ReportDataNeeded value to False, because the report loads all its data itself
	''' through the services in ImprimeMapa031NotaExame.
	''' </summary>
	Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
			For Each d As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
				data(d) = False
			Next
			Return data
		End Get
	End Property

	Private _ComSombreado As Boolean
	Public WriteOnly Property ComSombreado() As Boolean
		Set(value As Boolean)
			_ComSombreado = value
		End Set
	End Property

	Public Sub New()
		Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB031f")
		Me.ButtonToolTip = "Pauta de avaliação final - Provas de equivalência à frequência"

		' Clicks go to the parameterless Print, which leaves _send unchanged.
		Me.SetActionToPrintClick(AddressOf Me.Print)
	End Sub

	Private Sub Print()
		Bus.Publish(New ClicouNumaImpressao(MyBase.SessionId))

		Dim jEscolheTurmas As New JEscolhe_NivelEnsino_Turmas_EB031e With {
			.SelecionouOpcoes = AddressOf Imprime
		}

		CType(jEscolheTurmas, Form).ShowDialog()
	End Sub

	Private Sub Imprime(ByVal escola As String, ByVal FK_NivelEnsino As InovarServices.EnsinoBasico.NivelEnsino, ByVal Fase As Integer, ByVal FK_Turmas As List(Of Integer), tipo As [Shared].DownloadContentType, extensao As String,
				formatoNome As FormatoNomeAluno)
		Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()
		Dim appHelper = ApplicationHelper.GetFromApplication()
		' FirstOrDefault gives 0 for an empty class list, and that 0 is the class JoinPages' Else
		' branch prints.
		Dim data = New MyData(FK_Turmas, FK_Turmas.FirstOrDefault, FK_NivelEnsino, Fase, sessionHelper.AnoLectivo.Inteiro, sessionHelper.AnoLectivo.Texto, Nothing, appHelper.Escola.ID, escola, appHelper.Config.OrdenarPautaAlfabeticamente, appHelper.Escola.Acores, formatoNome)
		data.PrePrintConfis = New PrePrintDTO() With {.Formato = tipo, .Extensao = extensao}
		Dim asyncTask As New ASyncTask(300, "", Nothing)
		asyncTask.Run(AddressOf Me.JoinPages, data,
					AddressOf Me.PrintIt,
					data.PrePrintConfis)
	End Sub

	Private Sub JoinPages(param As Object)
		Dim data As MyData = CType(param, MyData)
		Me.Cursor = Cursors.WaitCursor
		' The Else branch runs one print for data.PK_Turma, which Imprime has set to the first
		' class or 0.
		If data.PKs_Turma.Count > 0 Then
			For Each pk In data.PKs_Turma
				' PK_Turma is overwritten on each pass, so after the loop it holds the last class;
				' the footer data is fetched fresh for each class.
				data.PK_Turma = pk
				ImprimeMapa031(data.PK_Turma, data.PrePrintConfis.Formato, data.Fase, data.AnoLectivo, data.AnoLectivoTexto, data.FK_Escola, data.OrdenarPautaAlfabeticamente, data.Acores, data.GetFooterDataPautaFrequencia(data.PK_Turma), data.FormatoNome, data.PrePrintConfis.ExcelComRodape)
			Next
		Else
			ImprimeMapa031(data.PK_Turma, data.PrePrintConfis.Formato, data.Fase, data.AnoLectivo, data.AnoLectivoTexto, data.FK_Escola, data.OrdenarPautaAlfabeticamente, data.Acores, data.GetFooterDataPautaFrequencia(data.PK_Turma), data.FormatoNome, data.PrePrintConfis.ExcelComRodape)
		End If
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub ImprimeMapa031(pkTurma As Integer, tipo As [Shared].DownloadContentType, fase As Integer, AnoLectivo As Integer, AnoLectivoTexto As String, FK_Escola As Integer, OrdenarPautaAlfabeticamente As Boolean,
				Acores As Boolean, footerData As DTOReport.FooterDataPautaFrequencia, formatoNome As FormatoNomeAluno, excelComRodape As Boolean)

		' Spaces are stripped from each abbreviation before the subjects are split into page
		' groups, so the header shows the trimmed text.
		Dim ToDo As Stack(Of InovarServices.DALDTOs.DTODisciplinasTurma) = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True).ToStack()

		For Each item In ToDo
			item.Abreviatura = UtilService.RemoveEspacosDisciplina(item.Abreviatura)
		Next

		'Faz-se o report para cada 16 disciplinas
		Dim numCadernos As Double = ToDo.Count / 16
		' One pass per group of 16 subjects: for example 35 subjects give 35/16 = 2.1875, and
		' Ceiling makes that 3 passes, each calling Pop(16); with no subjects Ceiling(0) = 0 and
		' nothing is printed.
		For index As Double = 1 To Math.Ceiling(numCadernos)
			ImprimeMapa031NotaExame(ToDo.Pop(16), pkTurma, tipo, fase, AnoLectivo, AnoLectivoTexto, FK_Escola, OrdenarPautaAlfabeticamente, Acores, footerData, formatoNome, excelComRodape)
		Next
	End Sub

	Private Sub ImprimeMapa031NotaExame(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), pkTurma As Integer, tipo As [Shared].DownloadContentType, fase As Integer, AnoLectivo As Integer, AnoLectivoTexto As String,
									FK_Escola As Integer, OrdenarPautaAlfabeticamente As Boolean, Acores As Boolean, footerData As DTOReport.FooterDataPautaFrequencia, formatoNome As FormatoNomeAluno, excelComFoto As Boolean)

		Dim impressoesService As New ImpressoesService
		Dim report As EB031_EX_PautaFinal
		Dim res As New DataTable
		' Classes that use semesters need a separate query; both queries take the same arguments.
		If MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(pkTurma) Then
			res = impressoesService.ImprimirMapa031ExProvasEquivalenciaFrequenciaSemestres(pkTurma, lDisciplinas, OrdenarPautaAlfabeticamente, Acores, AnoLectivo, FK_Escola, fase, formatoNome)
		Else
			res = impressoesService.ImprimirMapa031ExProvasEquivalenciaFrequencia(pkTurma, lDisciplinas, OrdenarPautaAlfabeticamente, Acores, AnoLectivo, FK_Escola, fase, formatoNome)
		End If

		' An empty result adds no page, so this group of subjects is left out of the output
		' without any message.
		If res.Rows.Count = 0 Then
			Exit Sub
		End If

		Dim escolaService As New GLOBAL_.EscolaService
		Dim turmaService As New InovarServices.EnsinoBasico.TurmaService
		Dim turmaServiceNovoLayout As New TurmaServiceNovoLayout
		Dim utilService As New GLOBAL_.UtilService

		'LE LEGENDAS
		Dim legendas As New List(Of String)
		legendas.Add("N - Nota do período")
		legendas.Add("CF - Classificação final")
		legendas.Add("PF - Prova final")
		' The grade legend and the Alineas text are read from the first row only.
		legendas.Add(CStr(res.Rows(0).Item("LegendaNotas")))

		Dim Alineas = CStr(res.Rows(0).Item("Alineas"))
		' Uses the third entry of the class's observation list.
		Dim observacoes = turmaServiceNovoLayout.DaListaObservacoesTurma(pkTurma)(2)

		'IR BUSCAR DADOS AO FOOTER
		footerData.EscondeSecretario = False
		' These flags change the footerData object that JoinPages passed in, and every subject
		' group of the same class shares it.
		footerData.EscondeDT = True
		footerData.EscondeData = True
		' The title is built from the phase, for example fase 2 gives "2ª fase das provas de
		' equivalência à frequência", and the legends are joined with "; ".
		report = New EB031_EX_PautaFinal(NomeReduzidoRelatorio, AnoLectivoTexto, turmaService.DaNomeAnoTurma(pkTurma), escolaService.DaNomeEscolaPelaTurma(pkTurma), $"{fase}ª fase das provas de equivalência à frequência", turmaService.DaDesignacaoTurma(pkTurma), String.Join("; ", legendas), footerData.TituloSecretario, footerData.Secretario, footerData.DT,
													 footerData.TituloDocente, footerData.NomeOrgaoGestao, footerData.OrgaoGestao, False, True, footerData.EscondeData, footerData.EscondeDiretor, footerData.EscondeDT, footerData.EscondeSecretario,
													 "PF", "--", Alineas, observacoes, footerData.MostraLogoFSE)

		Dim dyn As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
		' Header keys are 1-based and follow subject order: three subjects give Disc1doCabecalho
		' to Disc3doCabecalho, one for each abbreviation.
		For ind = 1 To lDisciplinas.Count
			dyn($"Disc{ind}doCabecalho") = lDisciplinas(ind - 1).Abreviatura
		Next

		Dim nota = New Nota
		Dim percentagens = New Percentagem

		' The filled nota is what SetCabecalhoDaTabela later receives as the table header.
		utilService.SetValuesOfDictionaryTo(Of Nota)(dyn, nota)

		report.AddSource(res)
		report.AddSubRow(percentagens)
		report.SetCabecalhoDaTabela(nota)
		report.SetToReport()

		' excelComFoto holds the ExcelComRodape value that JoinPages passed down.
		AddPage(report, tipo, excelComFoto)
	End Sub

End Class
