' Builds a PDF record sheet for each chosen student, with photo, identity document, birthplace,
' address and contacts for the student and both parents. A click opens a pre-print dialog where
' the user picks a group of students or a range of process numbers. The dialog's choice goes to
' GetData, which groups student keys by class name, and then to the second GenerateReport, which
' loads each student's data into one report row. PublishReport stores the produced bytes in _pdf,
' which the PDF property exposes, and passes _send to Publish.
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico

Public Class EB191
	Inherits ButtonTelerik
	Implements IAmReportButton

	''' <summary>
	''' Stays True unless the public Print(send) overload sets it, and is read only when the report
	''' is published.
	''' </summary>
	Private _send As Boolean = True
	''' <summary>
	''' Stays Nothing until PublishReport has run at least once.
	''' </summary>
	Private _pdf As Byte()

	Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	Public Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB191")
		ButtonToolTip = "Ficha A5 Amarela"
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

			' Every ReportDataNeeded value gets a False entry first, so the dictionary has a key
			' for each member before Alunos and Aluno are switched on.
			For Each itmDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
				_return(itmDataNeeded) = False
			Next

			_return(ReportDataNeeded.Alunos) = True
			_return(ReportDataNeeded.Aluno) = True

			Return _return
		End Get
	End Property

	Private Sub Print()
		' The dialog offers both group selection and a process-number interval, and hands the
		' user's settings to GenerateReport(PrePrintDTO) as its callback.
		PrePrint.Open(AddressOf GenerateReport, PrePrint.Opcao.EscolheGrupoAlunosIntervaloProcessos)
	End Sub

	Private Sub GenerateReport(data As PrePrintDTO)
		Dim reportData = GetData(data)
		' Warns and stops when no class has at least one student. For example, {"7A": []} counts
		' as having no records.
		If reportData.TurmasAlunos Is Nothing OrElse Not reportData.TurmasAlunos.Any(Function(t) t.Value.Any) Then
			MyMsg.W("Não existem registos a imprimir.")
			Exit Sub
		End If
		GenerateReport(reportData)
	End Sub


	''' <summary>
	''' Maps a class label to its list of student keys and keeps the dialog settings beside them.
	''' </summary>
	Private Class MyData
		Inherits DTOReport

		Public Config As PrePrintDTO
		Public Property TurmasAlunos As Dictionary(Of String, List(Of Integer)) = New Dictionary(Of String, List(Of Integer))

		Public Sub New(turmasAlunos As Dictionary(Of String, List(Of Integer)), config As PrePrintDTO)
			Me.TurmasAlunos = turmasAlunos
			Me.Config = config
		End Sub
	End Class

	Private Function GetData(data As PrePrintDTO) As MyData

		' An interval choice skips the session's class and student context entirely.
		If data.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.IntervaloProcessos Then
			Return GetDataIntervalos(data)
		End If

		Dim _return As New Dictionary(Of String, List(Of Integer))


		'agora existe a impressão consoante a turma
		Dim helper As SessionHelper = SessionHelper.GetFromSession
		Dim turmas_nome As New Dictionary(Of Integer, String)


		' The all-students choice takes every class that DaListaTurmas returns for level 1 and the
		' current school year.
		If data.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.TodosAlunos Then
			'nesta impressão estou a filtrar só as turmas do EB


			For Each x In New InovarServices.EnsinoBasico.TurmaService().DaListaTurmas(1, helper.AnoLectivo.Inteiro)
				turmas_nome(x.PK_Turma) = x.NomeTurma
			Next
			data.TodosAlunos = True
		Else
			' Otherwise only the class in the session's report context is used, and only when its
			' key is positive. With no class, the result is empty and the caller shows the
			' warning.
			If helper.Report.FK_Turma > 0 Then
				turmas_nome(helper.Report.FK_Turma) = helper.Report.Nome_Turma
			End If
			' True only for the whole-class choice. Any other choice falls through to the single
			' student below.
			data.TodosAlunos = data.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.TodosAlunosTurma
		End If

		For Each turma In turmas_nome
			Dim PK_Alunos As New List(Of Integer)

			If data.TodosAlunos Then
				Dim matriculasService As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService
				For Each elem In matriculasService.Get_PKsMatriculaEAlunoDaTurma(turma.Key)
					' Only the Value of each returned pair is kept as the student key.
					PK_Alunos.Add(elem.Value)
				Next
			ElseIf helper.Report.FK_Aluno > 0 Then
				PK_Alunos.Add(helper.Report.FK_Aluno)
			End If

			' Keyed by class name, so a later class with the same name replaces the earlier one's
			' list.
			_return(turma.Value) = PK_Alunos
		Next

		Return New MyData(_return, data)
	End Function


	Private Function GetDataIntervalos(data As PrePrintDTO) As MyData
		Dim _return As New Dictionary(Of String, List(Of Integer))

		' Item1 and Item2 are passed unchanged as the first and last process numbers of the range.
		Dim numeroInicial = data.IntervaloNumerosProcesso.Item1
		Dim numeroFinal = data.IntervaloNumerosProcesso.Item2

		Dim _alunos = New GLOBAL_.AlunoService().DaListaPKAlunosPorIntervaloProcessos(numeroInicial, numeroFinal)
		' The interval result goes under a single placeholder key, and GenerateReport ignores
		' keys. The empty check looks at the student lists, so an interval that matches
		' nothing still shows the no-records warning.
		_return("1") = _alunos

		Return New MyData(_return, data)
	End Function

	Private Sub GenerateReport(data As MyData)
		Dim ms As New InovarServices.EnsinoBasico.MatriculaService

		Dim util As New GLOBAL_.UtilService
		Dim rpt As New Relatorios.Alunos.EB191.Relatorio
		Dim formulas As New List(Of Relatorios.Alunos.EB191.Relatorio.Formula)
		For Each itmTurma In data.TurmasAlunos
			For Each itm In itmTurma.Value
				' Identity, postal-code record and photo are each loaded separately for every
				' student key.
				Dim ident As IdentAluno = New IdentAluno(itm)
				Dim morada As New DALMISI.T_Codigos_Postai(ident.Id_Codigo_Postal)
				Dim img As Imagem = New Imagem(Imagem.Columns.Fk_Aluno, itm)
				Dim foto = img.ImagemX.TryResizeImage(200)
				' The document number is chosen in priority order: OutroDocIdent, then Bi, then
				' Cedula, then Passaporte. It stays empty when none is present.
				Dim sOutroDoc As String = String.Empty
				If ident.OutroDocIdent IsNot DBNull.Value Then
					sOutroDoc = ident.OutroDocIdent

				ElseIf ident.BiHasValue Then
					sOutroDoc = ident.Bi
				ElseIf ident.Cedula IsNot DBNull.Value Then
					sOutroDoc = ident.Cedula
				ElseIf ident.Passaporte IsNot DBNull.Value Then
					sOutroDoc = ident.Passaporte
				End If
				Dim novaFormula As New Relatorios.Alunos.EB191.Relatorio.Formula

				novaFormula.Foto = foto
				novaFormula.Nome = ident.Nome
				novaFormula.Numero = ident.NumeroProcesso

				' An absent birth date prints as an empty string instead of failing.
				novaFormula.DataNascimento = If(ident.NascimentoHasValue, ident.Nascimento.To_ddmmyyyy_ZeroPadded, String.Empty)
				' A non-convertible Id_Naturalidade falls back to 0. The municipality code is then
				' the first four characters of the parish code, so "110601" gives "1106". A
				' shorter code is used whole.
				Dim FK_Freguesia As String = util.DaCodFreguesia(util.TryGetValue(Of Integer)(ident.Id_Naturalidade, 0))
				Dim FK_Concelho As String = Mid(FK_Freguesia, 1, 4)
				novaFormula.Naturalidade = util.DaFreguesia(FK_Freguesia).Freguesia
				novaFormula.Concelho = util.DaConcelho(FK_Concelho).Concelho
				novaFormula.NumeroDocIdent = sOutroDoc
				novaFormula.Tlf = ident.TELEFONE1
				novaFormula.Tlmvl = ident.Telemovel
				novaFormula.Morada = ident.Residencia
				novaFormula.Localidade = morada.Localidade
				' Postal code parts are joined with a dash, so "1000" and "001" give "1000-001".
				novaFormula.CodPostal = morada.Codigo & "-" & morada.CP3
				novaFormula.Email = ident.Email

				novaFormula.Pai_Nome = ident.Pai
				' TELEFONE2 is the father's phone and TELEFONE3 the mother's, while TELEFONE1 went
				' to the student.
				novaFormula.Pai_Tlf = ident.TELEFONE2
				novaFormula.Pai_Tlmvl = ident.Telemovel_Pai
				novaFormula.Pai_Email = ident.Email_Pai

				novaFormula.Mae_Nome = ident.Mae
				novaFormula.Mae_Tlf = ident.TELEFONE3
				novaFormula.Mae_Tlmvl = ident.Telemovel_Mae
				novaFormula.Mae_Email = ident.Email_Mae

				formulas.Add(novaFormula)

			Next
		Next
		' All rows from every class go into one report. Class labels are not printed.
		rpt.SetToReport(formulas)
		AddPage(rpt)
		PublishReport()
	End Sub


	Private Sub PublishReport()
		' The published bytes are kept in _pdf so callers can read them through PDF after
		' printing.
		_pdf = Publish(_send, DownloadContentType.PDF, ".pdf", "", False)
	End Sub
End Class
