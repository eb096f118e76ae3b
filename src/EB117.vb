' Builds the same non-teaching-duty missing-summary report over a date range and generates it in
' the background. Print opens PrePrint for a start date, an end date and an output format.
' StartPrint wraps the options in a DTOReport and runs Generate through an ASyncTask. EndAsync
' then publishes with a file name into _pdf. Generate only adds pages, and EndAsync publishes them
' afterwards, so publishing depends on that order.
Imports Relatorios.Alunos
Imports i9.Services
Imports InovarMais.Reporting

Public Class EB117
	Inherits ButtonTelerik
	Implements IAmReportButton

	Public Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB117")
		ButtonToolTip = "Relação de sumários não elaborados por dia (entre datas) (componente não letiva)"

		SetActionToPrintClick(AddressOf Print)
	End Sub

	Private _send As Boolean = True

	Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
		End Get
	End Property

	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send
		Print()
	End Sub

	Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			Return {}
		End Get
	End Property

	Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim res = New Dictionary(Of ReportDataNeeded, Boolean)

			For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
				res(value) = False
			Next

			Return res
		End Get
	End Property

	Private Sub Print()
		Dim sessao = SessionHelper.GetFromSession
		PrePrint.Open(AddressOf StartPrint, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.PDF_DOC_Excel)
	End Sub

	Private Sub StartPrint(config As PrePrintDTO)
		' StartASyncPrint is the background work and receives data. EndAsync is handed the
		' original config so that the published file can be named from it.
		Dim task As New ASyncTask(300, "", Nothing)
		Dim data = New DTOReport With {
			.PrePrintConfis = config
			}

		task.Run(
			Sub(x) StartASyncPrint(x),
			data,
			Sub(x) EndAsync(x),
			config)
	End Sub

	Private Sub StartASyncPrint(Data As DTOReport)
		Generate(Data)
	End Sub

	Private Sub Generate(Data As DTOReport)
		Dim fs = New FaltaSumarios
		Dim aFormulas As New List(Of Relatorios.Alunos.EB117.Formula)

		' The header range joins the two dates with " - ", so a start S and an end E give "S - E".
		Dim r = New Relatorios.Alunos.EB117(New Relatorios.Alunos.EB117.Construtor With {
												.DataDeXaY = Data.PrePrintConfis.DataInicio & " - " & Data.PrePrintConfis.DataTermo,
												.IDRelatorio = NomeReduzidoRelatorio
											})

		Dim addFormula = Sub(s As FaltaSumarios.DTOSumarioAtividNletivasNelaborados)
											 Dim prof = s.Professor

											 Dim turma = s.Cargo
											 Dim dia = s.DataSumario
											 Dim tempo = s.Tempo
											 Dim break = "<span style=""color:red"">{0}</span>"
											 ' For an absent teacher, every shown column is
											 ' wrapped in the red span, and " (Faltou)" is added
											 ' to the teacher name rather than to the duty.
											 If s.professorFaltou Then
												 prof = String.Format(break, prof & " (Faltou)")
												 turma = String.Format(break, turma)
												 dia = String.Format(break, dia)
												 tempo = String.Format(break, tempo)
											 End If

											 aFormulas.Add(New Relatorios.Alunos.EB117.Formula With {
													.Cargo = turma,
													.Dia = dia,
													.Tempo = tempo,
													.Professor = prof
											 })
										 End Sub

		' Rows are sorted by teacher, then by DataSumario passed through Utils.CData rather than
		' by its raw value, and then by time and duty.
		fs.SumariosNaoElaboradosAtividadesNaoLetivas(Data.PrePrintConfis.DataInicio, Data.PrePrintConfis.DataTermo, Data.PrePrintConfis.HoraInicioHoraTermo) _
			.OrderBy(Function(x) x.Professor).ThenBy(Function(x) Utils.CData(x.DataSumario)).ThenBy(Function(x) x.Tempo).ThenBy(Function(x) x.Cargo) _
			.ForEach(addFormula)

		' An empty result adds no page, and unlike the single-day report, no warning is shown
		' here.
		If aFormulas.Count = 0 Then
			Exit Sub
		End If

		r.AddSource(aFormulas)
		r.SetToReport()
		AddPage(r, Data.PrePrintConfis.Formato, False)
	End Sub

	''' <summary>
	''' Runs as the completion callback and publishes the pages Generate added, under a name built
	''' from the options and NomeReduzidoRelatorio.
	''' </summary>
	Private Sub EndAsync(opcoes As PrePrintDTO)
		_pdf = PublishWithFileName(_send, opcoes, NomeReduzidoRelatorio)
	End Sub

	Private _pdf() As Byte
	Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property
End Class
