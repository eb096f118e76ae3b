' Produces a PDF sheet with one row per selected student, showing name, school year, class label,
' process number and photo. The pre-print dialog's choice goes to GetData, which maps class labels
' to student keys and captures the current school year. GenerateReport then loads every identity
' in one batch and builds the rows sorted by process number. The bytes from PublishReport are kept
' in _pdf for the PDF property.
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico

Public Class EB192
	Inherits ButtonTelerik
	Implements IAmReportButton

	Private _send As Boolean = True
	Private _pdf As Byte()

	Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	Public Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB192")
		ButtonToolTip = "Ficha papelaria e reprografia"
		SetActionToPrintClick(AddressOf Print)
	End Sub

	Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			Return ButtonText
		End Get
	End Property

	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send
		Print()
	End Sub

	Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			Return {}
		End Get
	End Property

	Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim _return As New Dictionary(Of ReportDataNeeded, Boolean)

			' Enum values are read as Integer and converted back, which still gives one False
			' entry per member.
			For Each iDataNeeded As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
				Dim dataNeeded As ReportDataNeeded = iDataNeeded
				_return(dataNeeded) = False
			Next

			_return(ReportDataNeeded.Alunos) = True
			_return(ReportDataNeeded.Aluno) = True

			Return _return
		End Get
	End Property

	Private Sub Print()
		' Only group selection is offered, so GetData has no process-interval branch.
		PrePrint.Open(AddressOf GenerateReport, PrePrint.Opcao.EscolheGrupoAlunos)
	End Sub

	Private Sub GenerateReport(data As PrePrintDTO)
		Dim reportData = GetData(data)
		' This only checks that some class key exists. A selected class with an empty student list
		' passes, and the report can come out with no rows.
		If reportData.TurmasAlunos Is Nothing OrElse Not reportData.TurmasAlunos.Any Then
			MyMsg.W("Não existem registos a imprimir.")
			Exit Sub
		End If
		GenerateReport(reportData)
	End Sub

	Private Class MyData
		Inherits DTOReport

		Public Property Config As PrePrintDTO
		Public Property AnoLetivo As Integer
		Public Property TurmasAlunos As Dictionary(Of String, List(Of Integer)) = New Dictionary(Of String, List(Of Integer))

		Public Sub New(turmasAlunos As Dictionary(Of String, List(Of Integer)), anoLetivo As Integer, config As PrePrintDTO)
			Me.TurmasAlunos = turmasAlunos
			Me.AnoLetivo = anoLetivo
			Me.Config = config
		End Sub

	End Class

	Private Function GetData(data As PrePrintDTO) As MyData
		Dim ts As New InovarServices.EnsinoBasico.TurmaService
		Dim _return As New Dictionary(Of String, List(Of Integer))


		'agora existe a impressão consoante a turma
		Dim helper As SessionHelper = SessionHelper.GetFromSession
		Dim turmas_nome As New Dictionary(Of Integer, String)


		If data.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.TodosAlunos Then
			'nesta impressão estou a filtrar só as turmas do EB
			Dim filtro = From x In ts.DaListaTurmas(1, helper.AnoLectivo.Inteiro) Where x.FK_Ano.IsBetween(9, 16)

			For Each x In filtro
				turmas_nome(x.PK_Turma) = x.NomeTurmaComNomeAnoEscolar
			Next
			data.TodosAlunos = True
		Else
			If helper.Report.FK_Turma > 0 Then
				' A single class gets its label from DaNomeTurmaComAnoSimples, so its Turma text
				' can differ in format from the all-classes path.
				turmas_nome(helper.Report.FK_Turma) = ts.DaNomeTurmaComAnoSimples(helper.Report.FK_Turma)
			End If
			data.TodosAlunos = data.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.TodosAlunosTurma
		End If

		For Each itm In turmas_nome
			Dim PK_Alunos As New List(Of Integer)

			If data.TodosAlunos Then
				For Each elem In New InovarServices.EnsinoBasico.MatriculasNovoLayoutService().Get_PKsMatriculaEAlunoDaTurma(itm.Key)
					PK_Alunos.Add(elem.Value)
				Next
			ElseIf helper.Report.FK_Aluno > 0 Then
				PK_Alunos.Add(helper.Report.FK_Aluno)
			End If

			' A repeated label replaces the earlier class's student list.
			_return(itm.Value) = PK_Alunos
		Next

		' The school year is taken from the session here and reused for every row's year label.
		Return New MyData(_return, helper.AnoLectivo.Inteiro, data)
	End Function

	Private Sub GenerateReport(data As MyData)
		Dim rpt As New Relatorios.Alunos.EB192.Relatorio
		Dim formulas As New List(Of Relatorios.Alunos.EB192.Relatorio.Formula)

		Dim all_alunos = data.TurmasAlunos.SelectMany(Function(x) x.Value)
		' One batch lookup covers every student. Try returns an empty IdentAluno for a missing
		' key, so that student's row prints blank instead of failing.
		Dim dic_identAlunos As Dictionary(Of Integer, IdentAluno) = InovarServices.EnsinoBasico.UtilService.DaIdentAlunos(all_alunos)


		For Each turma In data.TurmasAlunos
			For Each pk In turma.Value
				Dim ident = dic_identAlunos.Try(pk, New IdentAluno)
				Dim img As Imagem = New Imagem(Imagem.Columns.Fk_Aluno, pk)
				Dim foto = img.ImagemX.TryResizeImage(200)

				Dim novaFormula As New Relatorios.Alunos.EB192.Relatorio.Formula
				novaFormula.Nome = ident.Nome
				' The label is the stored year, a slash, then the following year.
				novaFormula.AnoLetivo = data.AnoLetivo.ToString & "/" & (data.AnoLetivo + 1).ToString
				novaFormula.Turma = turma.Key
				novaFormula.Numero = ident.NumeroProcesso.ToString
				novaFormula.Foto = foto
				formulas.Add(novaFormula)
			Next
		Next

		' Rows are sorted by numeric process number across all classes, so rows from different
		' classes interleave. CInteger turns the text number back into an integer for the
		' comparison.
		rpt.SetToReport(formulas.OrderBy(Function(x) Utils.CInteger(x.Numero)))
		AddPage(rpt)
		PublishReport()
	End Sub

	Private Sub PublishReport()
		_pdf = Publish(_send, DownloadContentType.PDF, ".pdf", "", False)
	End Sub
End Class
