' Builds the non-teaching-duty missing-summary report per teacher over a date range, adding one
' page for each teacher that has results. Print first checks the session for a selected teacher or
' a teacher list, then opens PrePrint for the dates. StartPrint runs StartASyncPrint inside an
' ASyncTask and publishes into _pdf when the task completes. StartASyncPrint walks the session's
' teacher dictionary and overwrites FK_Professor and Nome_Professor before each Generate call.
' Generate therefore reads its teacher from session state, not from a parameter.
Imports Relatorios.Alunos
Imports i9.Services
Imports InovarMais.Reporting

Public Class EB118
	Inherits ButtonTelerik
	Implements IAmReportButton

	Public Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB118")
		ButtonToolTip = "Relação de sumário não elaborados por professor (componente não letiva)"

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
			' Unlike the other two reports, Professor is marked as needed, since pages are built
			' per teacher.
			res(ReportDataNeeded.Professor) = True

			Return res
		End Get
	End Property

	Private Sub Print()
		Dim sessao = SessionHelper.GetFromSession

		' Printing proceeds when a teacher is selected or when the list holds at least one key
		' above 0. For example, FK_Professor 0 with only key 0 in Professores shows the warning
		' and stops.
		If sessao.Report.FK_Professor = 0 Then
			Dim profs = sessao.Report.Professores.Where(Function(x) x.Key > 0)
			If profs.Count = 0 Then
				MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente)
				Exit Sub
			End If
		End If

		PrePrint.Open(AddressOf StartPrint, PrePrint.Opcao.DataInicio_DataTermo)
	End Sub

	Private Sub StartPrint(config As PrePrintDTO)
		Dim task As New ASyncTask(300, "", Nothing)
		Dim data = New DTOReport With {
			.PrePrintConfis = config
			}

		' The completion lambda publishes, as one result, every page added across the teacher
		' loop.
		task.Run(
			Sub(x) StartASyncPrint(x),
			data,
			Sub() _pdf = Publish(_send))
	End Sub

	Private Sub StartASyncPrint(data As DTOReport)
		' A selected teacher is written into Professores first, so the loop below also
		' covers that teacher.
		With data.MySession.Report.Professores
			If data.MySession.Report.FK_Professor <> 0 Then .Item(data.MySession.Report.FK_Professor) = data.MySession.Report.Nome_Professor

			For Each kvp In data.MySession.Report.Professores
				' Generate takes the teacher from these session fields, so they must be set before
				' each call. After the loop they still hold the last teacher iterated.
				data.MySession.Report.FK_Professor = kvp.Key
				data.MySession.Report.Nome_Professor = kvp.Value

				Generate(data)
			Next
		End With
	End Sub

	Private Sub Generate(Data As DTOReport)
		Dim fs = New FaltaSumarios
		Dim aFormulas As New List(Of Relatorios.Alunos.EB118.Formula)

		' The teacher's name goes in the header, which is why the rows below carry no Professor
		' column.
		Dim r = New Relatorios.Alunos.EB118(New Relatorios.Alunos.EB118.Construtor With {
												.DataDeXaY = Data.PrePrintConfis.DataInicio & " - " & Data.PrePrintConfis.DataTermo,
												.IDRelatorio = NomeReduzidoRelatorio,
												.Professor = Data.MySession.Report.Nome_Professor
											})

		Dim addFormula = Sub(s As FaltaSumarios.DTOSumarioAtividNletivasNelaborados)
											 Dim turma = s.Cargo
											 Dim dia = s.DataSumario
											 Dim tempo = s.Tempo
											 Dim break = "<span style=""color:red"">{0}</span>"
											 ' For an absent teacher, " (Faltou)" is appended to
											 ' the duty, since the name appears only in the
											 ' header.
											 If s.professorFaltou Then
												 turma = String.Format(break, turma & " (Faltou)")
												 dia = String.Format(break, dia)
												 tempo = String.Format(break, tempo)
											 End If

											 aFormulas.Add(New Relatorios.Alunos.EB118.Formula With {
													.Cargo = turma,
													.Dia = dia,
													.Tempo = tempo
											 })
										 End Sub

		' The query is narrowed to the current FK_Professor over the chosen range. A teacher with
		' no rows adds no page, and the loop moves on to the next one.
		fs.SumariosNaoElaboradosAtividadesNaoLetivas(Data.PrePrintConfis.DataInicio, Data.PrePrintConfis.DataTermo, Data.MySession.Report.FK_Professor, False) _
			.OrderBy(Function(x) x.Professor).ThenBy(Function(x) Utils.CData(x.DataSumario)).ThenBy(Function(x) x.Tempo).ThenBy(Function(x) x.Cargo) _
			.ForEach(addFormula)

		If aFormulas.Count = 0 Then
			Exit Sub
		End If

		r.AddSource(aFormulas)
		r.SetToReport()
		AddPage(r, Data.PrePrintConfis.Formato, False)
	End Sub

	Private _pdf() As Byte
	Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property
End Class
