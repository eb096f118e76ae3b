' Two report buttons share one flow: Print checks what is selected in the session and opens a
' PrePrint dialog, the dialog's callback adds report pages with AddPage, and Publish's result is
' kept in _pdf and exposed through PDF. EB112b builds a training contract for one student and a
' host company. It resolves which placement record to use before the dialog opens, fills the
' report formula with student, school, company and clause data, and then logs access to sensitive
' data. EB113 builds a behaviour record for one or more classes, running generation through
' ASyncTask: StartPrint adds the pages and FinishPrint publishes them. Calling Print(send) sets
' _send first and then runs the same path as a click.
#Region "Imports"
#Region "Imports"
Imports System.Data.Common
Imports System.Security.Policy
Imports Caracterizacao.DadosSensiveis
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Reporting
Imports InovarSisoDal
Imports InovarAlunos.EmbeddedResources
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports Relatorios.Alunos
Imports Relatorios.Alunos.[Global]
#End Region

#End Region


''' <summary>
''' MAPA 112 B
''' </summary>
''' <remarks></remarks>
Public Class EB112b
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Forwarded to Publish as its first argument; it stays True unless Print(send) sets it before
    ''' printing.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Keeps the output of the last run that reached Publish, or Nothing after a run that found no
    ''' contract clauses.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        MyBase.New()


        ' The short report name comes from this helper; NomeReduzidoRelatorio runs the same helper
        ' again on this ButtonText.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB112b")
        ButtonToolTip = "Contrato de Formação (com empresa)"

        ' A click runs the parameterless Print, the same path Print(send) uses.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "IAmReportButton"

    ''' <summary>
    ''' The long report name is the tooltip text, so changing the tooltip also changes the name used
    ''' in the access log.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Also used as the key of the company combo that Imprime reads back, and as the
            ' report's IDRelatorio, so it must give the same value during Print and during the
            ' callback.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag before starting the normal print flow, so the later Publish call in Imprime
    ''' sees it.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        'impressao separada de alunos
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The report is offered only for these three teaching levels.
            Return New NivelEnsino() {NivelEnsino.Secundario, NivelEnsino.Vocacional, NivelEnsino.CET}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value is set to False first, so the dictionary has a key for
            ' each one; only Aluno is then marked as required.
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(item) = False
            Next

            res(ReportDataNeeded.Aluno) = True

            Return res
        End Get
    End Property

#End Region
#Region "Variables"

    ''' <summary>
    ''' Placement record id, with sentinels: 0 means no placement was found, -1 means several were
    ''' found and the user must pick one in the dialog, and a positive value is the chosen record.
    ''' Print resets it on each run.
    ''' </summary>
    Private _FK_MatriculaAlunoECT As Integer = 0

    ''' <summary>
    ''' Caller entity, IP and view name are captured in Print before the dialog opens, and
    ''' SaveRGPDLog uses them after generation.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Lista de Ids de aluno
    ''' Usados para guardar log
    ''' </summary>
    ''' <remarks></remarks>
    Private _idsAlunos As List(Of Integer)

#End Region
#Region "Methods"


    ''' <summary>
    ''' Needs a student in the session, resolves the placement record, and opens the dialog only
    ''' when a placement is known or can be chosen there.
    ''' </summary>
    Private Sub Print()

        Dim session = SessionHelper.GetFromSession
        _FK_MatriculaAlunoECT = 0
        If (session.Report.FK_Aluno = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
        Else
            'vai buscar todos os estagios desse aluno
            'se tiver um preenche automaticamente
            'se tiver mais que um, ou se nao tiver nenhum tera q dar procurar para o utilizador escolher.

            Dim lVariantes As List(Of Tuple(Of PrePrint.Opcao, Object())) = New Tuple(Of PrePrint.Opcao, Object())() {
                Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})
                }.ToList()

            ' A placement id already in the session is used as is; otherwise the student's
            ' placements are looked up from the session's enrolment.
            If (session.Report.FK_MatriculaAlunoECT = 0) Then
                Dim lista = New InovarServices.EnsinoBasico.Vocacional.EstagioService().GetMatriculaEstagio(session.Report.FK_Matricula)
                ' Example: one placement makes its Id the choice with no combo; three placements
                ' add a company combo and set -1; none leaves 0, which leads to the warning below.
                Select Case lista.Count
                    Case 1
                        _FK_MatriculaAlunoECT = lista(0).Id
                    Case Is > 1
                        Dim config As New PreImpressao_ComboGenerica.Config()
                        config.Dados = lista
                        config.DisplayField = "empresa"
                        config.ValueField = "id"
                        config.TituloSeccao = "Local de estágio"
                        ' This Id is the key under which Imprime later finds the user's choice in
                        ' SelectedItemComboGenerica.
                        config.Id = NomeReduzidoRelatorio
                        lVariantes.Add(Tuple.Create(PrePrint.Opcao.ComboGenerica, New [Object]() {config}))
                        _FK_MatriculaAlunoECT = -1
                    Case Else
                        _FK_MatriculaAlunoECT = 0
                End Select
            Else
                _FK_MatriculaAlunoECT = session.Report.FK_MatriculaAlunoECT
            End If

            ' Only 0 stops here; -1 still goes on to the dialog so the user can choose.
            If _FK_MatriculaAlunoECT = 0 Then
                'apresentar mensagem ao utilizador para preencher as informações sobre o estágio
                MyMsg.W(MyMsg.MyWarnings.FaltaDeInformacaoSobreEstagioDoAluno)
            Else

                'Logue a utilizaçao do relatorio
                _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
                _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
                _vista = String.Concat(NomeReduzidoRelatorio, " ", NomeExtensoRelatorio)
                _idsAlunos = New List(Of Integer)

                ' The dialog always offers the PDF/DOC/Excel choice, plus the company combo when
                ' several placements exist; Imprime receives the user's answers.
                PrePrint.Open(AddressOf Imprime,
                      lVariantes.ToArray
                      )
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dialog callback: it settles the placement, generates the page, logs access, and publishes
    ''' only if a page was produced.
    ''' </summary>
    Private Sub Imprime(param As PrePrintDTO)
        Dim session = SessionHelper.GetFromSession

        ' A pending -1 is resolved from the combo entry keyed by NomeReduzidoRelatorio, cast to
        ' the placement type the combo was filled with.
        If _FK_MatriculaAlunoECT = -1 AndAlso param.SelectedItemComboGenerica IsNot Nothing Then
            Dim selectedItem = CType(param.SelectedItemComboGenerica(NomeReduzidoRelatorio),
                                    InovarServices.EnsinoBasico.Vocacional.EstagioService.MatriculaEstagio)

            If selectedItem IsNot Nothing Then
                _FK_MatriculaAlunoECT = selectedItem.Id
            End If

        End If

        ' If no choice was made, -1 remains and the run stops with a warning, with no page, log or
        ' publish.
        If _FK_MatriculaAlunoECT = -1 Then
            MyMsg.W(MyMsg.MyWarnings.FaltaDeInformacaoSobreEstagioDoAluno)
            Return
        End If

        ' Order matters: generation fills _idsAlunos, the log reads it, and an empty list means no
        ' page was added, so nothing is published.
        Imprime(session.Report.FK_Aluno, _FK_MatriculaAlunoECT, param.Extensao, param.Formato)
        SaveRGPDLog(_idsAlunos)

        If _idsAlunos.Count = 0 Then
            Return
        End If

        _pdf = Publish(_send, param)
    End Sub

    ''' <summary>
    ''' Loads the enrolment, placement record and company, builds the company address, reads the
    ''' clauses, picks the course name, fills the report formula, adds one page, and then records
    ''' the student id.
    ''' </summary>
    Private Sub Imprime(pkaluno As Integer, pkMatriculaAlunoECT As Integer, ext As String, formato As DownloadContentType)
        Dim _utilService = New InovarServices.GLOBAL_.UtilService
        Dim _curriculosService = New CurriculosService
        Dim _defaultData = GetDefaultData
        ' The enrolment may be Nothing; in that case pkTurma stays 0 when the course version is
        ' checked.
        Dim dto = New MatriculasNovoLayoutService().DaMatriculaETurma(pkaluno, SessionHelper.GetFromSession.AnoLectivo.Inteiro, False)

        Dim matriculaEct = New MatriculaAlunoCEFECT(pkMatriculaAlunoECT)
        Dim empresa = New Empresa(matriculaEct.Fk_Empresa)

        ' Postal parts are appended with a space only when not empty (VB treats Nothing as "");
        ' e.g. Morada "Rua A", CP4 "1000", CP3 "", Localidade "Lisboa" gives "Rua A 1000 Lisboa".
        Dim moradaEntidade = empresa.Morada
        If empresa.Fk_CodigoPostalHasValue Then
            Dim cdPostal = _utilService.DaDadosCodigoPostal(empresa.Fk_CodigoPostal)
            If cdPostal.CP4 <> "" Then
                moradaEntidade += " " + cdPostal.CP4
            End If
            If cdPostal.CP3 <> "" Then
                moradaEntidade += " " + cdPostal.CP3
            End If
            If cdPostal.Localidade <> "" Then
                moradaEntidade += " " + cdPostal.Localidade
            End If
        End If

        Dim pkTurma = 0
        If dto IsNot Nothing Then
            pkTurma = dto.Pk_Turma
        End If

        Dim id As New IdentAluno(pkaluno)
        Dim appHelper = ApplicationHelper.GetFromApplication()
        Dim rp As New DTOReport()
        ' The clause query result is disposed when the Using block ends, including on the early
        ' return.
        Using dt = New ImpressoesService().ImprimirMapa112b(pkMatriculaAlunoECT)
            ' With no clause rows the method returns before the student id is added, so the caller
            ' neither logs nor publishes.
            If dt.HasRows = False Then
                MyMsg.W("Não estão definidas as cláusulas do contrato (botão C) pelo que não pode gerar-se o documento.")
                _pdf = Nothing
                Return
            End If

            Dim versaoCurso = New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma)
            Dim nomeCurso = "Cursos De Educação e Formação"
            ' The default is CEF; Vocacional replaces it, and CET is checked last, so CET wins if
            ' both flags are set.
            If versaoCurso(NivelEnsino.Vocacional) Then
                nomeCurso = "Cursos Vocacionais"
            End If

            If versaoCurso(NivelEnsino.CET) Then
                nomeCurso = "Cursos Científico-Tecnológicos"
            End If


            ' Each clause row becomes one Formula.Clausula, in the order the query returns them.
            Dim listaClausulas = dt.ToTypedList(Of Relatorios.Alunos.EB112b.Formula.Clausula)()



            Using rel As New Relatorios.Alunos.EB112b.Relatorio()
                ' Curso and NomeCurso both receive the same course name; Morada and NIdentificacao
                ' are the sensitive fields named in the access log.
                Dim f As New Relatorios.Alunos.EB112b.Formula() _
                With {
                   .CargoDireccao = appHelper.Escola.TipoOrgaoGestao,
                   .Curso = nomeCurso,
                   .IDRelatorio = Me.NomeReduzidoRelatorio,
                   .Morada = id.Residencia,
                   .MoradaEscola = appHelper.Escola.Morada, _
                   .NIdentificacao = id.OutroDocIdent,
                   .NomeAluno = id.Nome,
                   .NomeEscola = appHelper.Escola.NomeImpressao,
                   .NomePresCE = appHelper.Escola.NomeOrgaoGestao,
                   .EntidadeAcolhimento = empresa.DesignacaoSocial,
                   .FuncaoRepresentanteEntidade = empresa.CargoRepresentante,
                   .MoradaEntidadeAcolhimento = moradaEntidade,
                   .RepresentanteEntidade = empresa.RepresentanteEmpresa,
                   .TipoIdent = _utilService.DaTipoIdentificacao(id.Id_TipoDocIdent, False),
                    .NomeCurso = nomeCurso,
                    .Clausulas = listaClausulas
                  }
                rel.SetToReport(f)

                ' The page is added in the format chosen in the dialog; Publish later assembles
                ' the added pages.
                Me.AddPage(rel, formato)
            End Using
        End Using

        ' The id is added only after a page exists; this list decides both logging and publishing.
        _idsAlunos.Add(id.Pk_IdentAluno)
    End Sub

    ''' <summary>
    ''' Builds a field map: school fields come from the application's school data, and the remaining
    ''' contract fields are empty placeholders.
    ''' </summary>
    Private Function GetDefaultData() As Dictionary(Of String, String)
        Dim res = New Dictionary(Of String, String)()
        Dim app = ApplicationHelper.GetFromApplication()

        res("EntidadeAcolhimento") = ""
        res("MoradaEntidadeAcolhimento") = ""
        res("RepresentanteEntidade") = ""
        res("FuncaoRepresentanteEntidade") = ""

        res("NomeEscola") = app.Escola.NomeImpressao
        res("MoradaEscola") = app.Escola.Morada
        res("NomePresCE") = app.Escola.NomeOrgaoGestao
        res("CargoDireccao") = app.Escola.TipoOrgaoGestao

        res("NomeAluno") = ""
        res("TipoID") = ""
        res("NumeroID") = ""
        res("MoradaAluno") = ""

        res("NomeCurso") = ""

        Return res
    End Function


    ''' <summary>
    ''' Dados sensiveis acedidos na impressão
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' Nothing is logged for an empty list; otherwise one entry covers the distinct students,
        ' the two data categories shown, the IP, the view name and the calling entity.
        If idsAlunos.HasItems() Then
            ' Log de todos os dados sensíeis visualizados
            Dim dadosSensiveisVisualizados As List(Of String)

            dadosSensiveisVisualizados = (New String() {"Doc. Ident", "Morada"}).ToList()

            Dim ltxt = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), dadosSensiveisVisualizados, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(ltxt)
        End If
    End Sub



#End Region
End Class

'    EB113
Public Class EB113
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Variables"

    ''' <summary>
    ''' Forwarded to Publish by FinishPrint; it stays True unless Print(send) sets it.
    ''' </summary>
    Private _send As Boolean = True

#End Region
#Region "Properties"

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Aplicação sendo usada: INOVAR+ ou Profisisonal
    ''' </summary>
    ''' <remarks></remarks>
    Private _appItem As AppItem = AppItem.INOVAR__Mais
#End Region
#Region "Constructor"

    ''' <summary>
    ''' The application item picks the behaviour grades option in the dialog and is passed to both
    ''' EB113 print methods.
    ''' </summary>
    Public Sub New(Optional AplicacaoPorDefeito As AppItem = InovarMais.Core.Shared.AppItem.INOVAR__Mais)
        MyBase.New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB113")
        ButtonToolTip = "Registo de comportamentos dos alunos por turma"

        _appItem = AplicacaoPorDefeito
        SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region
#Region "IAmReportButton"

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

    ''' <summary>
    ''' Sets the flag before running the normal print flow, so FinishPrint publishes with it.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' No teaching level is listed for this report.
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded key is present as False; both the single class and the class
            ' list are then marked as needed.
            For Each item As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                res(item) = False
            Next

            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.Turmas) = True

            Return res
        End Get
    End Property

#End Region
#Region "Methods"

    Private Sub Print()
        Dim session = SessionHelper.GetFromSession
        ' Either a single class or a non-empty class list is enough to continue.
        If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            ' The two calls differ only in the grades option: professional grades for
            ' PROFISSIONAL, standard grades otherwise.
            If _appItem = AppItem.PROFISSIONAL Then
                PrePrint.Open(AddressOf GenerateReport, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.MostraGrausComportamento, PrePrint.Opcao.GrausDeComportamentoProfissional, PrePrint.Opcao.PDF_Excel)
            Else
                PrePrint.Open(AddressOf GenerateReport, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.MostraGrausComportamento, PrePrint.Opcao.GrausDeComportamento, PrePrint.Opcao.PDF_Excel)
            End If

        End If

    End Sub

    Private Sub GenerateReport(conf As PrePrintDTO)

        Dim session = SessionHelper.GetFromSession
        ' The single class is merged into the list; e.g. list keys {5, 7} with FK_Turma 7 give {5,
        ' 7, 7}, and Distinct reduces this to {5, 7}. FK_Turma 0 adds nothing.
        Dim pkTmp = If(session.Report.FK_Turma = 0, New Integer() {}, New Integer() {session.Report.FK_Turma})
        Dim Turmas As IEnumerable(Of Integer) = session.Report.Turmas.Keys.Concat(pkTmp)

        Imprime(Turmas.Distinct(),
                conf.dataInicio,
                conf.dataTermo,
                session.AnoLectivo.Inteiro,
                conf.ComGrausComportamento,
                conf,
                conf.GrausDeComportamento)
    End Sub

    ''' <summary>
    ''' Packs the dialog answers into Input and hands the work to a background task; dto carries
    ''' conf so FinishPrint can read the format.
    ''' </summary>
    Private Sub Imprime(pksturma As IEnumerable(Of Integer), dataInicio As DateTime, dataTermo As DateTime, anoLetivo As Integer, ComComportamentos As Boolean,
                        conf As PrePrintDTO, graus As List(Of Impressao.EB113.Grau))

        Dim dto = New DTOReport()
        dto.PrePrintConfis = conf

        Dim t As New Input()

        t.anoLetivo = anoLetivo
        t.ComComportamentos = ComComportamentos
        t.dataInicio = dataInicio
        t.dataTermo = dataTermo
        t.pksturmas = pksturma
        t.NomeReduzidoRelatorio = Me.NomeReduzidoRelatorio
        t.DTOReport = dto
        t.Graus = graus

        Dim task = New ASyncTask(300)

        ' StartPrint runs with t and adds the pages; FinishPrint then runs with dto and publishes.
        task.Run(AddressOf StartPrint, t, AddressOf FinishPrint, dto)
    End Sub

    Private Sub StartPrint(param As Input)
        ' With no classes no page is added, but FinishPrint still calls Publish.
        If param.pksturmas IsNot Nothing AndAlso param.pksturmas.Any Then
            Dim i = New Impressao.EB113()
            ' The behaviours flag selects the print method; both get the same Input values and the
            ' application item.
            If param.ComComportamentos Then
                Me.AddPage(i.PrintComComportamento(
                New Impressao.EB113.Input() With
                {
                    .Formato = param.DTOReport.PrePrintConfis.Formato,
                    .NomeReduzidoRelatorio = param.NomeReduzidoRelatorio,
                    .dataInicio = param.dataInicio,
                    .dataTermo = param.dataTermo,
                    .ComComportamentos = param.ComComportamentos,
                    .anoLetivo = param.anoLetivo,
                    .pksturmas = param.pksturmas,
                    .Graus = param.Graus
                }, _appItem))
            Else
                Me.AddPage(i.PrintSemComportamento(
                New Impressao.EB113.Input() With
                    {
                        .Formato = param.DTOReport.PrePrintConfis.Formato,
                        .NomeReduzidoRelatorio = param.NomeReduzidoRelatorio,
                        .dataInicio = param.dataInicio,
                        .dataTermo = param.dataTermo,
                        .ComComportamentos = param.ComComportamentos,
                        .anoLetivo = param.anoLetivo,
                        .pksturmas = param.pksturmas,
                        .Graus = param.Graus
                    }, _appItem))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Publishes the pages added by StartPrint, using the dialog settings carried in the DTOReport.
    ''' </summary>
    Private Sub FinishPrint(param As DTOReport)
        _pdf = Me.Publish(_send, param.PrePrintConfis)
    End Sub

    ''' <summary>
    ''' Parameter bag for the background step; Imprime sets all its properties, so the empty Graus
    ''' list is replaced by the dialog's value.
    ''' </summary>
    Public Class Input
        Public Property pksturmas As IEnumerable(Of Integer)

        Public Property dataInicio As DateTime
        Public Property dataTermo As DateTime
        Public Property anoLetivo As Integer
        Public Property ComComportamentos As Boolean
        Public Property DTOReport As DTOReport

        Public Property NomeReduzidoRelatorio As String

        Public Property Graus As List(Of Impressao.EB113.Grau) = New List(Of Impressao.EB113.Grau)

    End Class
#End Region
End Class
