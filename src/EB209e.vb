' Builds a report with one page per process ID from DL54 service data, then publishes all the
' pages as a single file. The interactive path runs Print, then PrePrint.Open with GetOptions,
' then the Print(PrePrintDTO) callback, then an ASyncTask that runs PrintMassiveData and
' GenerateReport for each ID, with SendReport as its completion callback.
' PrintComunicacoesImplementation takes a second path: it builds one page for the student's active
' process and calls SendReport directly, always as PDF. Both paths share _idsProcessos, _tipo,
' _send and _pdf, so _tipo must be set before any page is added. Subclasses can change the
' protected settings and GetOptions.
Imports Relatorios.Alunos
Imports InovarMais.Core.Extensions

Public Class EB209e
	Inherits ButtonTelerik
	Implements IAmReportButton, IDL54ProcessoReport, IAmReportComunicacoes

	''' <summary>
	''' A new dictionary is built on every read, with every ReportDataNeeded value mapped to False,
	''' so the report asks for none of the shared data.
	''' </summary>
	Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim d As New Dictionary(Of ReportDataNeeded, Boolean)

			For Each el As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
				d(el) = False
			Next

			Return d
		End Get
	End Property

	Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			Return New InovarServices.EnsinoBasico.NivelEnsino() {}
		End Get
	End Property

	''' <summary>
	''' With process ID 0, _idsProcessos starts as {0} until PrintMany replaces it. GenerateReport
	''' adds no page for an ID that returns no data.
	''' </summary>
	Public Sub New()
		Me.New(0)
	End Sub

	Public Sub New(idProcesso As Integer)
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB209e")
		ButtonToolTip = "Identificação da necessidade de medidas"

		TituloRelatorio = ButtonToolTip

		_idsProcessos = New List(Of Integer) From {idProcesso}

		SetActionToPrintClick(AddressOf Print)
	End Sub

	''' <summary>
	''' Print(send) stores this flag, and SendReport reads it later when it publishes the pages.
	''' </summary>
	Private _send As Boolean = True
	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send
		Print()
	End Sub

	Public Sub Print()
		' Print(PrePrintDTO) is passed as the callback that receives the options chosen in the
		' dialog.
		PrePrint.Open(AddressOf Print, GetOptions)
	End Sub

	Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			Return ButtonText
		End Get
	End Property


	Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	''' <summary>
	''' These protected settings are copied into MyData at print time, so subclasses change the
	''' report by overriding them.
	''' </summary>
	Protected TituloRelatorio As String = ""
	Protected ApenasMedidasDecididas As Boolean = False
	Protected MedidasPorDisciplina As Boolean = False
	Protected MostraAssinaturaAlunoEE As Boolean = False
	Protected CabecalhoAssinaturas As String = "Responsável pela sinalização"
    Protected TituloMedidas As String = "Medidas propostas"
	Protected MostraAssinaturaSinalizador As Boolean = True

	''' <summary>
	''' The format choice always comes first and the footer logo always comes last. The student and
	''' guardian signature prompts are added only when MostraAssinaturaAlunoEE is set. The yes/no
	''' option carries a label, a setter into PrePrintDTO.AssinaturaAluno, and a default of True.
	''' </summary>
	Protected Overridable Function GetOptions() As Tuple(Of PrePrint.Opcao, Object())()
		Dim l As New List(Of Tuple(Of PrePrint.Opcao, Object()))
		l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))


		If MostraAssinaturaAlunoEE Then
			l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, {"Assinatura aluno", New Action(Of Boolean, PrePrintDTO)(Sub(x As Boolean, opcoes As PrePrintDTO) opcoes.AssinaturaAluno = x), True}))
			l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.AssinaturaEncEdc, {True}))
		End If

		l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraLogotipoRodape, {"Mostrar logótipo de financiamento no rodapé"}))
		Return l.ToArray
	End Function

	Private Sub Print(conf As PrePrintDTO)
		Dim session As SessionHelper = SessionHelper.GetFromSession
		Dim app = ApplicationHelper.GetFromApplication

		' This must be set before any page is added, because AddPage and SendReport both read
		' _tipo.
		_tipo = conf.Formato
		' Pages from an earlier run are discarded, so the file holds only this run's processes.
		ClearPages()

		' The session, school and protected settings are captured here. The background work reads
		' them only through this object, plus _tipo.
		Dim myd As _
			New MyData With {.AnoLetivo = session.AnoLectivo.Inteiro, .AnoLetivoTexto = session.AnoLectivo.Texto, .IDRelatorio = ButtonText, .TituloRelatorio = TituloRelatorio, .IdsProcessos = _idsProcessos, .NomeDiretor = app.Escola.NomeOrgaoGestao, .AssinaturaSinalizador = MostraAssinaturaSinalizador, .AssinaturaAluno = conf.AssinaturaAluno, .AssinaturaEE = conf.AssinaturaEncEdc, .MedidasPorDisciplina = MedidasPorDisciplina, .CabecalhoAssinaturas = CabecalhoAssinaturas, .TituloMedidas = TituloMedidas, .ApenasMedidasDecididas = ApenasMedidasDecididas, .MostraLogotipoRodape = conf.MostraLogotipoRodape}
		Dim bg As New ASyncTask(300, "", Nothing)
		bg.Run(AddressOf PrintMassiveData, myd, AddressOf SendReport)
	End Sub

	Private _idsProcessos As List(Of Integer)
	Private _tipo As Inovarmais.Core.Shared.DownloadContentType

	''' <summary>
	''' The new IDs stay in place for later prints from this button.
	''' </summary>
	Public Sub PrintMany(idsProcessos As List(Of Integer)) Implements IDL54ProcessoReport.PrintMany
		_idsProcessos = idsProcessos
		Print()
	End Sub

	Private Sub PrintMassiveData(param As Object)
		' The parameter is typed Object to fit ASyncTask.Run, so it is cast back to MyData here.
		Dim conf As MyData = param

		For Each idProcesso In conf.IdsProcessos
			GenerateReport(conf, idProcesso)
		Next
	End Sub

	''' <summary>
	''' The published bytes are named after ButtonText and kept in _pdf, which the PDF property
	''' exposes.
	''' </summary>
	Protected Sub SendReport()
		Dim p = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio, False)
		_pdf = p
	End Sub

	Private _pdf As Byte()

	Protected Sub GenerateReport(conf As MyData, idProcesso As Integer)

		Dim r As DL54.DL54_IdentificacaoNecessidades = DL54.DL54_Service.GetDadosReportIdentificacaoNecessidades(idProcesso, conf.MedidasPorDisciplina, conf.ApenasMedidasDecididas)

		' The process is skipped without error when there is no data, no measures or no class. A
		' run can therefore publish fewer pages than it has IDs.
		If r Is Nothing OrElse r.Medidas Is Nothing OrElse Not r.Medidas.Any OrElse r.Turma Is Nothing Then
			Exit Sub
		End If

		' Item1 holds the student's name and Item2 holds a nullable birth date.
		Dim dadosAluno = (New InovarServices.GLOBAL_.AlunoService).DaNomeEDataNascimentoAluno(r.IdAluno)

		Dim d = New Relatorios.Alunos.EB209e.Dados With
				{.IDRelatorio = conf.IDRelatorio, .TituloRelatorio = conf.TituloRelatorio, .AnoEscolaridade = r.Turma.AnoAluno,
				 .NivelEducacaoEnsino = r.Turma.NivelEnsino,
				 .AnoLetivo = conf.AnoLetivoTexto, .Escola = (New InovarServices.GLOBAL_.EscolaService).GetNomeEscolaPeloPK(r.Turma.IdEscola), .Nome = dadosAluno.Item1, .NomeTurma = r.Turma.DadosTurma.NomeTurmaComAno,
				 .RazoesIdentificacaoNecessidade = r.Fundamentacao, .EstrategiasUltrapassarDificuldadesApresentadas = r.EstrategiasDificuldades,
				 .Medidas = (From x In r.Medidas Order By x.Ordem Select New Relatorios.Alunos.EB209e.Medida(x.CategoriaPlural, x.Descricao, x.Disciplinas)).ToList,
				 .CabecalhoMedidas = conf.TituloMedidas, .CabecalhoAssinaturas = conf.CabecalhoAssinaturas}

		' Without this flag, the list of signalling names is left unset.
		If conf.AssinaturaSinalizador Then
			d.NomeResponsaveisSinalizacao = New List(Of String) From {r.NomeSinalizador}
		End If

		' The list is always created, even if it stays empty. The student's entry is added before
		' the guardian's.
		d.NomeAssinaturasAlunoEE = New List(Of Relatorios.Alunos.EB209e.AssinaturaAlunoEE)

		If conf.AssinaturaAluno Then
			d.NomeAssinaturasAlunoEE.Add(New Relatorios.Alunos.EB209e.AssinaturaAlunoEE(d.Nome, "Nome do aluno"))
		End If

		If conf.AssinaturaEE Then
			' The guardian is looked up only when asked for, through the class's enrolment ID and
			' application.
			Dim enc As InovarServices.DALDTOs.DTOEncEducacao = (New InovarServices.EnsinoBasico.MatriculaService).DaDadosEncarregadoEducacaoPelaMatricula(r.Turma.IdMatricula, r.Turma.DadosTurma.Aplicacao)
			d.NomeAssinaturasAlunoEE.Add(New Relatorios.Alunos.EB209e.AssinaturaAlunoEE(enc.Nome, "Nome do EE"))
		End If


		d.DataCriacaoRegisto = ""

		' Birth date and age are filled in only when the birth date is known. The age is measured
		' at the signalling date, not today.
		If dadosAluno.Item2.HasValue Then
			d.DataDeNascimento = dadosAluno.Item2.Value.To_ddmmyyyy_ZeroPadded
			d.Idade = (New InovarServices.GLOBAL_.UtilService).CalculaIdade(dadosAluno.Item2.Value.Date, r.DataSinalizacao.Date)
		End If


		' The report object is disposed as soon as AddPage returns.
		Using report = New Relatorios.Alunos.EB209e(d, conf.MostraLogotipoRodape)
			AddPage(report, _tipo, False)
		End Using

	End Sub

	Class MyData
		Property TituloRelatorio As String
		Property IdsProcessos As List(Of Integer)
		Property AnoLetivo As Integer
		Property AnoLetivoTexto As String
		Property IDRelatorio As String
		Property NomeDiretor As String
		Property AssinaturaSinalizador As Boolean
		Property AssinaturaAluno As Boolean
		Property AssinaturaEE As Boolean
		Property CabecalhoAssinaturas As String
		Property MedidasPorDisciplina As Boolean
		Property TituloMedidas As String
		Property ApenasMedidasDecididas As Boolean
        Property MostraLogotipoRodape As Boolean
	End Class


	Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
		PrintComunicacoesImplementation(send, idAluno, dtoR)
	End Sub

	''' <summary>
	''' This path resets the shared state and forces PDF output. It produces a page for the
	''' student's active process in the session's school year, with no footer logo and, by default,
	''' no student or guardian signatures.
	''' </summary>
	Public Overridable Sub PrintComunicacoesImplementation(send As Boolean, idAluno As Integer, dtoR As DTOReport, Optional assinaturaAluno As Boolean = False, Optional assinaturaEE As Boolean = False)
		ClearPages()
		' _pdf is cleared first, so a failure before SendReport leaves no result from an earlier
		' run.
		_pdf = Nothing
		_send = send
		_tipo = Inovarmais.Core.Shared.DownloadContentType.Pdf
		HideWarningMessage()

		Dim idProcesso As Integer = DL54.DL54_Service.GetIdProcessoAtivo(idAluno, dtoR.MySession.AnoLectivo.Inteiro)

		Dim myd As _
			New MyData With {.AnoLetivo = dtoR.MySession.AnoLectivo.Inteiro, .AnoLetivoTexto = dtoR.MySession.AnoLectivo.Texto, .IDRelatorio = ButtonText, .TituloRelatorio = TituloRelatorio, .IdsProcessos = New List(Of Integer) From {idProcesso}, .NomeDiretor = dtoR.MyApp.Escola.NomeOrgaoGestao, .AssinaturaSinalizador = MostraAssinaturaSinalizador, .AssinaturaAluno = assinaturaAluno, .AssinaturaEE = assinaturaEE, .MedidasPorDisciplina = MedidasPorDisciplina, .CabecalhoAssinaturas = CabecalhoAssinaturas, .TituloMedidas = TituloMedidas, .ApenasMedidasDecididas = ApenasMedidasDecididas, .MostraLogotipoRodape = False}

		' Unlike Print, this runs on the caller's thread, so _pdf is ready when the call returns.
		GenerateReport(myd, idProcesso)
		SendReport()
	End Sub

End Class
