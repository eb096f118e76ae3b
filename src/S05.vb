' Builds the S05 report from each student's active HabilitacoesSecundario record, either for the
' single selected student or for every student enrolled in the selected classes, and joins the
' results into one file. A click runs Print, which checks the data and opens the pre-print dialog.
' The dialog calls ImprimeMapa005 with the chosen format, which runs GenerateReport once per
' student. It then either sends the merged bytes as a download or publishes them on the bus.
' _send, set before the dialog opens, picks that last step, and _pdf keeps the bytes that the PDF
' property returns.
Imports Caracterizacao
Imports CrystalDecisions.CrystalReports.Engine
Imports DL54
Imports Gizmox.WebGUI.Common
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoSecundario
Imports InovarServices.GLOBAL_
Imports InovarServices.DALDTOs
Imports InovarSisoDal
Imports Relatorios.Alunos
Imports SubSonic

Public Class S05
	Inherits ButtonReport
	Implements IAmReportButton

	''' <summary>
	''' Set by Print(Boolean) and read at the end of ImprimeMapa005: True sends the file as a
	''' download, False publishes it on the bus instead.
	''' </summary>
	Private _send As Boolean = True

#Region "Propriedades"

	''' <summary>
	''' Last merged output, either joined PDF bytes or a zip of Word streams, written by
	''' ImprimeMapa005 and returned by the PDF property; Nothing until a print finishes.
	''' </summary>
	Private _pdf As Byte()

#End Region

	Public Sub New()
		Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S05")

		Me.ButtonToolTip = "Termos Resenha"

		' The click goes through the public Print(Boolean), so every click resets _send to True
		' before printing.
		SetActionToPrintClick(Sub() Print(True))
	End Sub

#Region "Implementação IAmReportButton"

	Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return Me.ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			' Built from ButtonText, which the constructor already produced with the same helper,
			' and used as the base name of the delivered file.
			Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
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

			' Every flag starts False so the dictionary holds a key for each enum value; only the
			' two inputs this report reads are then switched on.
			For Each x In [Enum].GetValues(GetType(ReportDataNeeded))
				res(x) = False
			Next

			res(ReportDataNeeded.Turma) = True
			res(ReportDataNeeded.Aluno) = True

			Return res
		End Get
	End Property

#End Region

	Private Sub Print()
		Dim badData = New Dictionary(Of String, Boolean)

		Dim _sessionHelper = SessionHelper.GetFromSession

		' BadDataOn receives an empty dictionary, and a True result stops here before any dialog
		' opens.
		If Utils.BadDataOn(badData) Then
			Return
		End If

		' ImprimeMapa005 runs later, as the dialog's callback, receiving the user's settings in a
		' PrePrintDTO; the dialog is opened with the PDF and Word option set.
		PrePrint.Open(AddressOf ImprimeMapa005, PrePrint.Opcao.PDF_DOC)
	End Sub

	Private Sub ImprimeMapa005(conf As PrePrintDTO)
		Me.Cursor = Cursors.WaitCursor

		Dim _sessionHelper = SessionHelper.GetFromSession

		Dim reports = New List(Of IO.Stream)

		' A selected student wins; the class list is used only when FK_Aluno is 0 or less, and
		' with neither the reports list stays empty.
		If _sessionHelper.Report.FK_Aluno > 0 Then
			reports.Add(GenerateReport(_sessionHelper.Report.FK_Aluno, conf))
		ElseIf _sessionHelper.Report.Turmas.Count > 0 Then
			For Each turmaItem As KeyValuePair(Of Integer, String) In _sessionHelper.Report.Turmas
				Dim idTurma = turmaItem.Key
				' Created anew for each class, so duplicates are only removed within one class.
				Dim alunosVistos = New HashSet(Of Integer)

				' Grouping by student, enrolment, class name and level gives one row per distinct
				' combination, so a student with two enrolments in the class yields two rows,
				' which alunosVistos reduces to one report.
				Dim alunosTurma = InovarDal.DALENSINOBASICO.DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "Fk_Aluno", AggregateFunction.GroupBy), New Aggregate(Matricula.Pk_MatriculaColumn, "Pk_Matricula", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy), New Aggregate(Matricula.Fk_NivelColumn, "Fk_Ano", AggregateFunction.GroupBy)).
					From(Matricula.Schema).
					InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
					Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0)

				For Each linha In alunosTurma.Rows
					Dim idAluno = DataRows.Try(Of Integer)(linha, "Fk_Aluno", 0)

					' A missing or unreadable Fk_Aluno comes back as the default 0, and that row
					' is skipped, as is a further enrolment of a student already printed.
					If idAluno = 0 OrElse Not alunosVistos.Add(idAluno) Then
						Continue For
					End If

					reports.Add(GenerateReport(idAluno, conf))
				Next

			Next
		End If

		' PDF streams are merged into one document, Word streams are zipped with a .doc extension;
		' any other format leaves _pdf holding its previous value.
		If conf.Formato = DownloadContentType.PDF Then
			_pdf = Utils.JuntarVariosPDFsNumSo(Me, reports, False)
		ElseIf conf.Formato = DownloadContentType.Doc Then
			_pdf = Zip.CompressStreamsToByteArray(reports, ".doc")
		End If

		If _send Then
			SendFile(PDF, Me.NomeReduzidoRelatorio & conf.Extensao, conf.Formato)
		Else
			Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, PDF, Me.NomeReduzidoRelatorio, conf.Extensao, conf.Formato))
		End If

		Me.Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' Returns one exported stream for the student, or Nothing when there is no active
	''' HabilitacoesSecundario row or the service returns no qualification data for its curriculum.
	''' </summary>
	Private Function GenerateReport(idAluno As Integer, conf As PrePrintDTO) As IO.Stream
		Dim _utilService = New InovarServices.EnsinoBasico.UtilService
		Dim _classesService = New EnsinoSecundario.CurriculosService
		Dim _alunoService = New InovarServices.GLOBAL_.AlunoService
		Dim _secundarioService = New SecundarioService

		Dim _sessionHelper = SessionHelper.GetFromSession
		Dim _applicationHelper = ApplicationHelper.GetFromApplication
		Dim alunoIdent = New IdentAluno(idAluno)

		' ExecuteSingle takes one active record; its Fk_Curriculo and CodigoInternoCurso drive the
		' course lookup and the qualification data below.
		Dim _habilitacoesSecundario As InovarDal.DALIDENT.HabilitacoesSecundario = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.HabilitacoesSecundario.Schema) _
			.Where(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(alunoIdent.Pk_IdentAluno) _
			.And(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
			.ExecuteSingle(Of InovarDal.DALIDENT.HabilitacoesSecundario)
		If _habilitacoesSecundario Is Nothing Then
			Return Nothing
		End If

		' The course is found by its internal code, not by primary key.
		Dim _curso = New Curso(Curso.Columns.Codigo_Interno, _habilitacoesSecundario.CodigoInternoCurso)

		Dim _habilitacoes As DTOHabilitacoesSecundario = _alunoService.DaHabilitacoesSecundario(alunoIdent.Pk_IdentAluno, _habilitacoesSecundario.Fk_Curriculo)
		If _habilitacoes Is Nothing Then
			Return Nothing
		End If
		Dim _DRnaturalidade = New InovarServices.EnsinoBasico.AlunoService().Get_DadosMoradaNaturalidade(idAluno)
		Dim _dt As New DataTable
		Dim strNotaMed As String = ""
		Dim strNotaMedAc1 As String = ""
		Dim strNotaMedicoes As String = ""
		' True only when both IsCientificoHumanistico and IsDecretoLei55 accept the course code;
		' it switches MediaConclusao from NotaMediaSemEF to Nota_MediaComEF.
		Dim cursoSemEducacaoFisica As Boolean = CodigosCursoSecundario.IsCientificoHumanistico(_curso.Codigo_Interno) AndAlso CodigosCursoSecundario.IsDecretoLei55(_curso.Codigo_Interno)
		Dim strdata As String = ""
		If _habilitacoes IsNot Nothing Then
			' 1900-01-01 means no diploma date, which leaves strdata empty.
			If _habilitacoes.Data_Diploma <> #01/01/1900# Then
				strdata = _habilitacoes.Data_Diploma
			End If

			_dt = New EnsinoSecundario.ImpressoesService().ImprimirMapa005(_habilitacoes, _habilitacoesSecundario.Fk_Curriculo)

			' Each average prints as the number followed by its words in brackets, e.g. 14 gives
			' "14(" plus DaNotaPorExtenso(14) plus ")"; a zero average prints "--" instead.
			strNotaMedicoes = _habilitacoes.NotaMediaSemEF & "(" & _utilService.DaNotaPorExtenso(_habilitacoes.NotaMediaSemEF) & ")"
			If _habilitacoes.NotaMediaSemEF = 0 Then
				strNotaMedicoes = "--"
			End If

			If cursoSemEducacaoFisica Then
				strNotaMedicoes = _habilitacoes.Nota_MediaComEF & "(" & _utilService.DaNotaPorExtenso(_habilitacoes.Nota_MediaComEF) & ")"
				If _habilitacoes.Nota_MediaComEF = 0 Then
					strNotaMedicoes = "--"
				End If
			End If

			strNotaMed = _habilitacoes.NotaMediaAcessoComEF & "(" & _utilService.DaNotaPorExtenso(_habilitacoes.NotaMediaAcessoComEF) & ")"
			If _habilitacoes.NotaMediaAcessoComEF = 0 Then
				strNotaMed = "--"
			End If
			strNotaMedAc1 = _habilitacoes.NotaMediaAcessoSemEF & "(" & _utilService.DaNotaPorExtenso(_habilitacoes.NotaMediaAcessoSemEF) & ")"
			If _habilitacoes.NotaMediaAcessoSemEF = 0 Then
				strNotaMedAc1 = "--"
			End If
		End If

		' The access average stays visible only for courses that pass neither
		' IsCientificoHumanistico nor the GetCodigosInternosAvaliacaoQualitativa list, and then
		' only if PAT converts to a nonzero number; the flag reaches the report inverted, as
		' EscondeMediaAcessoEnsinoSuperior.
		Dim mostraAcessoEnsinoSuperior As Boolean = Not CodigosCursoSecundario.IsCientificoHumanistico(_curso.Codigo_Interno) AndAlso Not MacauService.GetCodigosInternosAvaliacaoQualitativa.Contains(_curso.Codigo_Interno)
		If mostraAcessoEnsinoSuperior Then
			If _utilService.CDouble(_habilitacoes.PAT) = 0 Then
				mostraAcessoEnsinoSuperior = False
			End If
		End If
		Dim stream As IO.Stream
		Using rep As New SEC005_TermosResenha
			' Subreport 0 takes the logo table and the school name, and the main report takes the
			' rows from ImprimirMapa005.
			rep.Subreports(0).Database.Tables(0).SetDataSource(_applicationHelper.Logo)
			rep.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = CStr(_applicationHelper.Escola.NomeImpressao).ToCrystal(True)
			rep.Database.Tables(0).SetDataSource(_dt)

			rep.SetFormula("CargoDireccao", _applicationHelper.Escola.TipoOrgaoGestao)
			rep.SetFormula("CargoServicosAdministrativos", _applicationHelper.Escola.TipoChefeServicosAdministrativos)
			rep.SetFormula("Concelho", _DRnaturalidade.Naturalidade.Concelho)

			' Every occurrence of "Curso" is removed, so "Curso X" becomes " X" with its leading
			' space kept.
			rep.SetFormula("Curso", _curso.Nome.Replace("Curso", ""))
			' An empty 12th-year text prints as ----/--.
			rep.SetFormula("DataConclusao", If(_habilitacoes.AnoLectivo12Ano_Texto = "", "----/--", _habilitacoes.AnoLectivo12Ano_Texto))

			rep.SetFormula("DataDiploma", strdata)
			rep.SetFormula("Distrito", _DRnaturalidade.Naturalidade.Distrito)
			rep.SetFormula("MediaAcessoEnsinosuperior", strNotaMed)
			rep.SetFormula("MediaAcessoSemEF", strNotaMedAc1)
			rep.SetFormula("MediaAcesso", strNotaMed)
			rep.SetFormula("MediaConclusao", strNotaMedicoes)
			rep.SetFormula("Freguesia", _DRnaturalidade.Naturalidade.Freguesia)
			rep.SetFormula("NomeAluno", alunoIdent.Nome)
			rep.SetFormula("NomeMae", alunoIdent.Mae)
			rep.SetFormula("NomePai", alunoIdent.Pai)
			rep.SetFormula("NumProcAluno", CStr(alunoIdent.NumeroProcesso))
			rep.SetFormula("Estrangeiro", _DRnaturalidade.Naturalidade.Estrangeiro)
			rep.SetFormula("Naturalidade", _DRnaturalidade.Naturalidade.NaturalidadePais)


			rep.SetFormula("MediaAcesso", _habilitacoes.NotaMediaAcessoComEF & "(" & _utilService.PorExtenso(_habilitacoes.NotaMediaAcessoComEF) & ")")

			rep.SetFormula("EscondeMediaAcessoEnsinoSuperior", Not mostraAcessoEnsinoSuperior)
			' Subreport 1 carries the model code and the school's address, phone, fax and email.
			rep.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'S05'"
			rep.Subreports(1).DataDefinition.FormulaFields("MoradaEscola").Text = (_applicationHelper.Escola.Morada + " - " + _applicationHelper.Escola.CodigoPostal).ToCrystal(True)
			rep.Subreports(1).DataDefinition.FormulaFields("TelEscola").Text = (_applicationHelper.Escola.Telefone).ToCrystal(True)
			rep.Subreports(1).DataDefinition.FormulaFields("FaxEscola").Text = (_applicationHelper.Escola.Fax).ToCrystal(True)
			rep.Subreports(1).DataDefinition.FormulaFields("EmailEscola").Text = (_applicationHelper.Escola.Email).ToCrystal(True)

			' Word export only when Doc was chosen and PDF for every other format, so each stream
			' matches what ImprimeMapa005 merges or zips.
			If conf.Formato = DownloadContentType.Doc Then
				stream = rep.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
			Else
				stream = rep.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
			End If

			rep.Close()
		End Using

		' The exported stream is returned after the Using block has disposed the report, and the
		' caller reads it from there.
		Return stream

	End Function

End Class
