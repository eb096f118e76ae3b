' Builds a report of summaries not written for non-teaching duties on a single chosen day, and
' runs synchronously. A click calls Print, which opens PrePrint with date and hour-range options
' and hands it Imprime as the callback. Imprime queries the records, turns each one into a formula
' row, adds one page and publishes it into _pdf. The _send flag is set by Print(send) and read
' only when publishing.
Imports InovarMais.Reporting
Imports Relatorios.Alunos
Imports i9.Services

Public Class EB116
	Inherits ButtonTelerik
	Implements IAmReportButton

	Public Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB116")
		ButtonToolTip = "Relação de sumários não elaborados por dia (componente não letiva)"

		SetActionToPrintClick(AddressOf Print)
	End Sub

	''' <summary>
	''' Starts as True, so a plain button click publishes with send on. Print(send) overwrites it,
	''' and that value stays in place for later clicks.
	''' </summary>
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

			' Every ReportDataNeeded key is present and every value is False, so this report
			' requires no extra selection data.
			For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
				res(value) = False
			Next

			Return res
		End Get
	End Property

	Private Sub Print()
		PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.Data, PrePrint.Opcao.Tempo_Horas)
	End Sub

	Private Sub Imprime(opcoes As PrePrintDTO)
		Dim fs = New FaltaSumarios
		Dim report = New DTOReport With {
				.PrePrintConfis = opcoes
			}
		Dim d As Relatorios.Alunos.EB116
		d = New Relatorios.Alunos.EB116(NomeReduzidoRelatorio)

		Dim aFormulas As New List(Of Relatorios.Alunos.EB116.Formula)
		Dim addFormula = Sub(s As FaltaSumarios.DTOSumarioAtividNletivasNelaborados)
			' A blank Turma becomes "Sem turma"; otherwise year and class are joined with a space,
			' so Ano 7 and Turma A give "7 A".
			Dim turma = If(String.IsNullOrWhiteSpace(s.Turma), "Sem turma", s.Ano & " " & s.Turma)

			Dim cargo = s.Cargo
			Dim tempo = s.Tempo

			' For an absent teacher, cargo, tempo and turma are wrapped in a red HTML span, and "
			' (Faltou)" is appended to cargo, so the row stands out.
			If s.professorFaltou Then
				cargo = String.Format("<span style=""color:red"">{0}</span>", cargo & " (Faltou)")
				tempo = String.Format("<span style=""color:red"">{0}</span>", tempo)
				turma = String.Format("<span style=""color:red"">{0}</span>", turma)
			End If

			aFormulas.Add(New Relatorios.Alunos.EB116.Formula With {
												.Cargo = cargo,
												.Data = s.DataSumario,
												.Tempo = tempo,
												.Professor = s.Professor,
												.Turma = turma
											})
		End Sub

		' Start and end are both opcoes.Data, which limits the query to one day. Rows are added
		' ordered by teacher, then time, then duty.
		fs.SumariosNaoElaboradosAtividadesNaoLetivas(opcoes.Data, opcoes.Data, opcoes.HoraInicioHoraTermo) _
			.OrderBy(Function(x) x.Professor).ThenBy(Function(x) x.Tempo).ThenBy(Function(x) x.Cargo).ForEach(addFormula)

		' With no rows, a warning is shown and nothing is published, so _pdf keeps its previous
		' value.
		If aFormulas.Count = 0 Then
			MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
			Exit Sub
		End If

		d.SetToReport(aFormulas)
		AddPage(d, opcoes.Formato, False)
		_pdf = Publish(_send)
	End Sub

	Private _pdf() As Byte
	Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property
End Class
