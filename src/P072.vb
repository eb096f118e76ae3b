' Builds the per-student identification sheet as a Crystal report and delivers it as PDF, Word or
' Excel, either as a browser download or as a message on the bus. Print checks the session
' selection and opens the format dialog, which calls back GeraMapa. GeraMapa copies school and
' session values into fields, then either renders one student straight away or starts an async
' task that renders every selected student and finishes in MostrarPDFGerado. GerarMapa_P072
' gathers each student's data and fills the report, and every run first records an RGPD log entry
' through SaveRGPD. Formats and flags set in one step are read by later steps, so calls must keep
' that order.
Imports InovarAlunos.Relatorios.Crystal
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALIMAGENS
Imports InovarDal.DALMISI
Imports InovarProfissionalDAL.DALIDENT
Imports Gizmox.WebGUI.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DL54
Imports MembershipRolesProfiles.RGPD
Imports InovarMais.Core
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices.CrystalReportsExtensions

''' <summary>
''' Report button for the P072 sheet; its class-level fields carry state from Print through GeraMapa
''' to rendering and delivery.
''' </summary>
Public Class P072
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' True means SendFile delivers the output; False means it goes out as an ImprimeRelatorio
    ''' message on the Bus. Print(send) overwrites it before each run.
    ''' </summary>
    Private _send As Boolean = True
    Private ServicoTurma As New TurmaService
    Private ServicoMatricula As New MatriculaService

    ''' <summary>
    ''' Fixed at construction and used at every branch point: True selects the multi-student async
    ''' path that collects streams, False the single-student path that exports at once.
    ''' </summary>
    Private _veioDoMenuRelatorios As Boolean = False
    ''' <summary>
    ''' Filled in Print only on the single-student path; the menu path reads student ids from the
    ''' session inside Imprime(DTOReport).
    ''' </summary>
    Dim _IDAluno As Integer = 0
    ''' <summary>
    ''' Taken from the session in Print and reused for every student rendered in the run.
    ''' </summary>
    Dim _IDTurma As Integer = 0

    ''' <summary>
    ''' Format chosen in the pre-print dialog; GerarMapa_P072 uses it to choose the export type and
    ''' MostrarPDFGerado to choose how to package it.
    ''' </summary>
    Dim _Tipo As [Shared].DownloadContentType
    ''' <summary>
    ''' One exported stream per student on the menu path; cleared at the start of each batch and
    ''' merged or zipped at the end.
    ''' </summary>
    Dim _listaPDF As New List(Of IO.Stream)
    ''' <summary>
    ''' Returned by the PDF property.
    ''' </summary>
    Dim _pdf() As Byte

    ''' <summary>
    ''' Holds the full exception text from the async task; any non-blank value makes
    ''' MostrarPDFGerado show it instead of output.
    ''' </summary>
    Private _erroBarraProgresso As String = ""

    ''' <summary>
    ''' The fields from here to _anoLectivoTexto are captured from application and session in
    ''' GeraMapa before generation starts, so every sheet in one run uses the same values.
    ''' </summary>
    Dim _escolaID As Integer
    Dim _logotiposRelatorios As DataTable
    Dim _nomeImpressao As String
    Dim _licenciadoNosRelatorios As String
    Dim _nomeEmpresaNosRelatorios As String
    Dim _mostraLicencaNosRelatorios As Boolean
    Dim _anoLectivoTexto As String

    ''' <summary>
    ''' Caller IP and user entity are captured in GeraMapa so that SaveRGPD, which can run inside
    ''' the async task, has them ready.
    ''' </summary>
    Dim _ip As String

    Dim _entidadeUtilizadorRGPD As RGPD_LOG_Entidade

    ''' <summary>
    ''' NomeOriginalBotao is set before ButtonText because the name lookup receives it as an
    ''' argument. The click action is wired to the parameterless Print, so _send keeps its default
    ''' of True for clicks.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String, ByVal veioDoMenuRelatorios As Boolean)
        NomeOriginalBotao = "P072"
        ButtonToolTip = "Ficha de identificação do aluno"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        _veioDoMenuRelatorios = veioDoMenuRelatorios

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Entry point for callers that pick the delivery mode; it must set _send before Print starts,
    ''' because delivery reads the flag much later.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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

    ''' <summary>
    ''' Starts with every ReportDataNeeded value set to False so the dictionary holds a key for each
    ''' member, then turns on only Aluno and Turma.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)()

            For Each needed As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(needed) = False
            Next

            result(ReportDataNeeded.Aluno) = True
            result(ReportDataNeeded.Turma) = True

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Lists only the Secundario level.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Validates the session selection and opens the format dialog; each failed check shows a
    ''' warning and stops before the dialog opens.
    ''' </summary>
    Private Sub Print()
        ' Users flagged E_GALMELIO get nothing: no check, no dialog and no sheet.
        If Not SessionHelper.GetFromSession.User.E_INOVAR Then
            ' This code runs only when the session user's E_INOVAR flag is False; for any other
            ' user Print returns without doing anything.
            Dim session As SessionHelper = SessionHelper.GetFromSession


            ' A class is always required, on both paths; 0 means none is selected.
            _IDTurma = session.Report.FK_Turma
            If _IDTurma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma) : Exit Sub
            End If

            If _veioDoMenuRelatorios Then
                ' The menu path accepts either a set of enrolments or one selected student; it
                ' stops only when both are missing.
                If session.Report.Matriculas.Count = 0 AndAlso session.Report.FK_Aluno = 0 Then
                    MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno, "Impressões") : Exit Sub
                End If
            Else
                ' The single-student path needs FK_Aluno itself and copies it into _IDAluno for
                ' the synchronous Imprime overload.
                _IDAluno = session.Report.FK_Aluno
                If _IDAluno = 0 Then
                    MyMsg.W("Não existe nenhum aluno para imprimir.", "Impressões") : Exit Sub
                End If
            End If

            ' GeraMapa runs only when the user confirms the dialog, and receives the chosen format
            ' in its PrePrintDTO.
            PrePrint.Open(AddressOf GeraMapa, PrePrint.Opcao.PDF_DOC_Excel)
        End If
    End Sub

    ''' <summary>
    ''' Callback from the pre-print dialog; it snapshots shared values and sends the work to the
    ''' async or synchronous path.
    ''' </summary>
    Private Sub GeraMapa(ByVal data As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor
        ' Must be set before any rendering, because both GerarMapa_P072 and MostrarPDFGerado
        ' branch on _Tipo.
        _Tipo = data.Formato

        Dim application As ApplicationHelper = ApplicationHelper.GetFromApplication

        _escolaID = application.Escola.ID
        _logotiposRelatorios = application.Escola_Profissional.LogotiposRelatoriosDataTable
        _nomeImpressao = application.Escola_Profissional.NomeImpressao
        _licenciadoNosRelatorios = application.Config_profissional.LicenciadoNosRelatorios
        _nomeEmpresaNosRelatorios = application.Config_profissional.NomeEmpresaNosRelatorios
        _mostraLicencaNosRelatorios = application.Config_profissional.MostraLicencaNosRelatorios

        Dim session = SessionHelper.GetFromSession
        _anoLectivoTexto = session.AnoLectivoProfissional.AnoLectivoTexto

        ' IP and user entity are read here, on the request, and reused by SaveRGPD for every
        ' student in the run.
        _ip = Me.GetCallerIP()
        _entidadeUtilizadorRGPD = RGPD_Helper.GetEntidadeUtilizador(session.User)

        If _veioDoMenuRelatorios Then
            ' Runs PreparaRelatorio in the background and calls MostrarPDFGerado when it finishes.
            ' Only PrePrintConfis is set on the DTO here.
            StartAsyncTask(Sub(a) PreparaRelatorio(a), New DTOReport With {.PrePrintConfis = data}, AddressOf MostrarPDFGerado, 300, "", Nothing)
        Else
            ' The single-student path renders and delivers at once, with no stream list and no
            ' completion callback.
            Imprime(_IDTurma)
        End If

        ' On the async path this resets the cursor right after the task starts, not after it ends.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Async task body; it turns any exception into text for MostrarPDFGerado rather than letting
    ''' it escape the task.
    ''' </summary>
    Private Sub PreparaRelatorio(ByVal data As DTOReport)
        ' Cleared first so an error from an earlier run does not block this run's output.
        _erroBarraProgresso = ""
        Me.Cursor = Cursors.WaitCursor
        Try
            Imprime(data)
        Catch ex As Exception
            ' ToString keeps the exception type and stack trace, and MostrarPDFGerado shows that
            ' whole text.
            _erroBarraProgresso = ex.ToString
        Finally
            ' Placed in Finally so the task is marked finished whether or not Imprime throws.
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Completion step of the async path: the error shows first, then the empty result, then one
    ''' packaged file per format.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        ' Trim makes a value made only of spaces count as no error.
        If Trim(_erroBarraProgresso) <> "" Then
            MyMsg.Print(_erroBarraProgresso) : Exit Sub
        End If

        ' The list is empty when no student was resolved or when _Tipo matched none of the export
        ' cases.
        If _listaPDF.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões") : Exit Sub
        End If

        ' Same packaging on both branches; only the way the bytes are delivered differs.
        If _send Then
            Select Case _Tipo
                Case [Shared].DownloadContentType.Doc
                    ' Word and Excel streams are not merged: each becomes its own entry in one
                    ' zip, with the extension given. For example, three students give one zip
                    ' holding three .doc entries.
                    SendFile(Zip.CompressStreamsToByteArray(_listaPDF, ".doc"), "Ficha_Identificacao.zip", [Shared].DownloadContentType.Zip)
                Case [Shared].DownloadContentType.Pdf_Normal
                    ' PDF is the only format merged into a single document instead of zipped.
                    SendFile(Utils.JuntarVariosPDFsNumSo(Me, _listaPDF, False), "Ficha_Identificacao.pdf", [Shared].DownloadContentType.Pdf)
                Case [Shared].DownloadContentType.Excel
                    SendFile(Zip.CompressStreamsToByteArray(_listaPDF, ".xls"), "Ficha_Identificacao.zip", [Shared].DownloadContentType.Zip)
            End Select
        Else
            ' Bus messages carry the base name and extension apart, with the same content type as
            ' the download branch.
            Select Case _Tipo
                Case [Shared].DownloadContentType.Doc
                    Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Zip.CompressStreamsToByteArray(_listaPDF, ".doc"), "Ficha_Identificacao", ".zip", [Shared].DownloadContentType.Zip))
                Case [Shared].DownloadContentType.Pdf_Normal
                    Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Utils.JuntarVariosPDFsNumSo(Me, _listaPDF, False), "Ficha_Identificacao", ".pdf", [Shared].DownloadContentType.Pdf))
                Case [Shared].DownloadContentType.Excel
                    Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Zip.CompressStreamsToByteArray(_listaPDF, ".xls"), "Ficha_Identificacao", ".zip", [Shared].DownloadContentType.Zip))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Multi-student rendering for the async path; a Nothing DTO does nothing at all and leaves
    ''' _listaPDF untouched.
    ''' </summary>
    Private Sub Imprime(ByVal data As DTOReport)
        If data IsNot Nothing Then
            ' Cleared here so streams from a previous run are not packaged again.
            _listaPDF.Clear()

            Dim matriculas As Dictionary(Of Integer, Integer) = data.MySession.Report.Matriculas

            Dim lista_Alunos As New List(Of Integer)

            ' Matriculas values are student ids. Distinct prints and logs a student once even when
            ' several enrolments point to them. An empty dictionary falls back to the single
            ' selected student, if there is one.
            If matriculas.Any() Then
                lista_Alunos = matriculas.Values.Distinct.ToList
                SaveRGPD(lista_Alunos, _entidadeUtilizadorRGPD)
            ElseIf data.MySession.Report.FK_Aluno <> 0 Then
                lista_Alunos.Add(data.MySession.Report.FK_Aluno)
                SaveRGPD(lista_Alunos, _entidadeUtilizadorRGPD)
            End If

            ' Each student is rendered against the same class id, _IDTurma, taken from the session
            ' in Print.
            For Each idAluno In lista_Alunos
                GerarMapa_P072(_IDTurma, idAluno)
            Next

            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Single-student path: the student comes from _IDAluno, which Print set.
    ''' </summary>
    Private Sub Imprime(ByVal IDTurma As Integer)
        Imprime(IDTurma, _IDAluno)
    End Sub

    ''' <summary>
    ''' Logs the access and then renders one sheet; the RGPD entry is written before any personal
    ''' data is read.
    ''' </summary>
    Private Sub Imprime(ByVal IDTurma As Integer, ByVal IDAluno As Integer)
        SaveRGPD(New List(Of Integer) From {IDAluno}, _entidadeUtilizadorRGPD)

        GerarMapa_P072(IDTurma, IDAluno)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Gathers one student's data into local strings and fills and exports the P072 report. Every
    ''' local defaults to an empty string, so a missing or null value prints as blank. On the menu
    ''' path the export goes into _listaPDF; on the other path it is delivered at once.
    ''' </summary>
    Private Sub GerarMapa_P072(ByVal idTurma As Integer, ByVal idAluno As Integer)

        Dim aluno_DataNascimento As String = ""

        Dim aluno_IDMatricula As Integer = 0
        Dim aluno_AnoTurmaNumOrdem_1 As String = ""
        Dim aluno_AnoTurmaNumOrdem_2 As String = ""
        Dim aluno_AnoTurmaNumOrdem_3 As String = ""

        Dim aluno_Validade_BI As String = ""
        Dim aluno_Naturalidade As String = ""
        Dim aluno_Nacionalidade As String = ""
        Dim aluno_NumFiscal_Aluno As String = ""
        Dim aluno_NumBeneficiario As String = ""
        Dim aluno_SistemaSaude As String = ""

        Dim aluno_CodigoPostal As String = ""
        Dim aluno_ValidadeVacina As String = ""
        Dim aluno_EscalaoSubsidio As String = ""
        Dim aluno_NumElementosAgregadoFamiliar As String = ""
        Dim aluno_NecessidadesEducativasEspeciais As String = ""
        Dim aluno_LinguaEstrangeira_1 As String = ""
        Dim aluno_LinguaEstrangeira_2 As String = ""
        Dim aluno_TemComputador As String = ""
        Dim aluno_TemInternet As String = ""

        Dim aluno_NaturalidadePai As String = ""
        Dim aluno_NacionalidadePai As String = ""
        Dim aluno_ContactoPai As String = ""
        Dim aluno_FormacaoAcademicaPai As String = ""
        Dim aluno_ProfissaoPai As String = ""
        Dim aluno_AreaProfPai As String = ""
        Dim aluno_SituacaoEmpregoPai As String = ""

        Dim aluno_NaturalidadeMae As String = ""
        Dim aluno_NacionalidadeMae As String = ""
        Dim aluno_ContactoMae As String = ""
        Dim aluno_FormacaoAcademicaMae As String = ""
        Dim aluno_ProfissaoMae As String = ""
        Dim aluno_AreaProfMae As String = ""
        Dim aluno_SituacaoEmpregoMae As String = ""

        Dim aluno_ParentescoEE As String = ""
        Dim aluno_NomeEE As String = ""
        Dim aluno_NaturalidadeEE As String = ""
        Dim aluno_NacionalidadeEE As String = ""
        Dim aluno_ContactoEE As String = ""
        Dim aluno_EmailEE As String = ""
        Dim aluno_MoradaEE As String = ""
        Dim aluno_CodigoPostalEE As String = ""
        Dim aluno_FormacaoAcademicaEE As String = ""
        Dim aluno_ProfissaoEE As String = ""
        Dim aluno_AreaProfEE As String = ""
        Dim aluno_SituacaoEmpregoEE As String = ""

        Dim aluno_SegSocialOuADSE As String = ""
        Dim aluno_NumSegSocialOuADSE As String = ""

        Dim aluno_TipoIdentificacao As String = ""
        Dim aluno_NumeroIdentificacao As String = ""

        ' Shared helper for the identity-document type and postal-code lookups below.
        Dim u As New UtilService

        'DADOS ALUNO [Aba Pessoais]
        '   [Esquerda cima]
        Dim aluno As New IdentAluno(idAluno)
        ' Dates use ToShortDateString, so their layout follows the current culture.
        If aluno.NascimentoHasValue Then
            aluno_DataNascimento = aluno.Nascimento.ToShortDateString
        End If

        '   [Esquerda baixo]
        If aluno.Id_TipoDocIdentHasValue Then
            ' The second argument to DaTipoIdentificacao is passed as False.
            aluno_TipoIdentificacao = u.DaTipoIdentificacao(aluno.Id_TipoDocIdent, False)
        End If

        ' Fields without a HasValue flag are checked against DBNull.Value before they are assigned
        ' to a string.
        If aluno.OutroDocIdent IsNot DBNull.Value Then
            aluno_NumeroIdentificacao = aluno.OutroDocIdent
        End If

        'Validade_BI
        If aluno.ValidadeDocIdentHasValue Then
            aluno_Validade_BI = aluno.ValidadeDocIdent.ToShortDateString
        End If

        '   Naturalidade/Nacionalidade
        If aluno.Id_NaturalidadePaisHasValue Then
            ' Birthplace is read from the same nationality table, using the birthplace country id.
            aluno_Naturalidade = New Nacionalidade_Misi(aluno.Id_NaturalidadePais).Nacionalidade
        End If

        If aluno.Id_NacionalidadeHasValue Then
            aluno_Nacionalidade = New Nacionalidade_Misi(aluno.Id_Nacionalidade).Nacionalidade
        End If

        'DADOS PAI
        If aluno.Id_Nacionalidade_PaiHasValue Then
            ' Parent lookups keep the empty default when no record is found for the id (IsNew).
            Dim naconalidade As New Nacionalidade_Misi(aluno.Id_Nacionalidade_Pai)
            If Not naconalidade.IsNew Then
                aluno_NacionalidadePai = naconalidade.Nacionalidade
            End If
        End If

        If aluno.Id_Nacionalidade_MaeHasValue Then
            Dim naconalidade As New Nacionalidade_Misi(aluno.Id_Nacionalidade_Mae)
            If Not naconalidade.IsNew Then
                aluno_NacionalidadeMae = naconalidade.Nacionalidade
            End If
        End If

        If aluno.Id_Naturalidade_PaiHasValue Then
            Dim naconalidade As New Nacionalidade_Misi(aluno.Id_Naturalidade_Pai)
            If Not naconalidade.IsNew Then
                aluno_NaturalidadePai = naconalidade.Nacionalidade
            End If
        End If

        If aluno.Id_Naturalidade_MaeHasValue Then
            Dim naconalidade As New Nacionalidade_Misi(aluno.Id_Naturalidade_Mae)
            If Not naconalidade.IsNew Then
                aluno_NaturalidadeMae = naconalidade.Nacionalidade
            End If
        End If

        '   Família
        If aluno.Codigo_Nivel_PaiHasValue Then
            ' FormacaoAcademica is read directly, with no IsNew check.
            aluno_FormacaoAcademicaPai = New FormacaoAcademica_Misi(aluno.Codigo_Nivel_Pai).FormacaoAcademica
        End If

        ' Occupation leads to a second lookup: its Classe_Id is matched on the CodClasseProf
        ' column to get the occupational area, and that area is filled only when the occupation
        ' itself was found.
        If aluno.Codigo_Socio_PaiHasValue Then
            Dim profissao As New Profissao_Misi(aluno.Codigo_Socio_Pai)
            If Not profissao.IsNew Then
                aluno_ProfissaoPai = profissao.Profissao

                Dim classeProfissao As New ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, profissao.Classe_Id)
                If Not classeProfissao.IsNew Then
                    aluno_AreaProfPai = classeProfissao.Classe_Profissao
                End If
            End If
        End If

        If aluno.Id_SituacaoEmp_PaiHasValue Then
            aluno_SituacaoEmpregoPai = New SituacaoEmprego_Misi(aluno.Id_SituacaoEmp_Pai).SituacaoEmp
        End If

        If aluno.Codigo_Nivel_MaeHasValue Then
            aluno_FormacaoAcademicaMae = New FormacaoAcademica_Misi(aluno.Codigo_Nivel_Mae).FormacaoAcademica
        End If

        If aluno.Codigo_Socio_MaeHasValue Then
            Dim profissao As New Profissao_Misi(aluno.Codigo_Socio_Mae)
            If Not profissao.IsNew Then
                aluno_ProfissaoMae = profissao.Profissao

                Dim classeProfissao As New ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, profissao.Classe_Id)
                If Not classeProfissao.IsNew Then
                    aluno_AreaProfMae = classeProfissao.Classe_Profissao
                End If
            End If
        End If

        If aluno.Id_SituacaoEmp_MaeHasValue Then
            aluno_SituacaoEmpregoMae = New SituacaoEmprego_Misi(aluno.Id_SituacaoEmp_Mae).SituacaoEmp
        End If

        '[Direita cima]
        If aluno.NFiscalHasValue Then
            aluno_NumFiscal_Aluno = aluno.NFiscal
        End If

        If aluno.N_Benef IsNot DBNull.Value Then
            aluno_NumBeneficiario = aluno.N_Benef
        End If

        If aluno.Id_Servico_SocialHasValue Then
            Dim servico_Social As New SistemaSaude(aluno.Id_Servico_Social)
            If Not servico_Social.IsNew Then
                aluno_SistemaSaude = servico_Social.Nome
            End If
        End If

        ' Father's contact: the mobile number first, then TELEFONE2 as a fallback.
        If aluno.Telemovel_Pai IsNot DBNull.Value Then
            aluno_ContactoPai = aluno.Telemovel_Pai
        End If
        ' The fallback also applies when the mobile exists but is blank or only spaces, because
        ' Trim turns it into an empty string.
        If Trim(aluno_ContactoPai) = "" AndAlso aluno.TELEFONE2 IsNot DBNull.Value Then
            aluno_ContactoPai = aluno.TELEFONE2
        End If

        If aluno.Telemovel_Mae IsNot DBNull.Value Then
            aluno_ContactoMae = aluno.Telemovel_Mae
        End If
        ' Same fallback for the mother, using TELEFONE3.
        If Trim(aluno_ContactoMae) = "" AndAlso aluno.TELEFONE3 IsNot DBNull.Value Then
            aluno_ContactoMae = aluno.TELEFONE3
        End If

        ' Only SubsidioEntidade values above 1 get a description; 0 and 1 leave the field blank.
        If aluno.SubsidioEntidadeHasValue AndAlso aluno.SubsidioEntidade > 1 Then
            aluno_SegSocialOuADSE = New TipoAbonoFamilium(aluno.SubsidioEntidade).Descricao
        End If

        If aluno.SubsidioNumero IsNot DBNull.Value Then
            aluno_NumSegSocialOuADSE = aluno.SubsidioNumero
        End If

        '[Direita baixo]
        Dim localPostal() As String = Split(u.DaDadosCodigoPostal(Utils.VerificaCampoNuloVemDaBaseDados(aluno.Id_Codigo_Postal, "0")), "#")
        ' The lookup result is split on '#' into code, number and locality, and then rebuilt. For
        ' example, "1000#001#Localidade" becomes "1000-001 Localidade". A null Id_Codigo_Postal is
        ' sent to the lookup as "0", and indexes 0 to 2 are always read.
        aluno_CodigoPostal = localPostal(0) 'Código Postal
        aluno_CodigoPostal &= "-" & localPostal(1) 'Número
        aluno_CodigoPostal &= " " & localPostal(2) 'Localidade


        If aluno.DataProximaVacinaHasValue Then
            aluno_ValidadeVacina = aluno.DataProximaVacina.ToShortDateString
        End If

        ' The numeric household size is converted to a string on assignment.
        If aluno.NElementosAgregadoHasValue Then
            aluno_NumElementosAgregadoFamiliar = aluno.NElementosAgregado
        End If


        'ANO TURMAS (ano mais recente é que conta)
        Dim aux = ServicoTurma.DaLista3TurmasCurso(idTurma, _escolaID)
        ' A non-zero Count counts as True. When the list is not empty, entries 0, 1 and 2 are all
        ' read.
        If aux.Count Then
            Dim turmaAno_1 As New Turma(aux(0))
            If Not turmaAno_1.IsNew Then
                ' Fk_Ano 14, 15 and 16 give the prefixes 10º, 11º and 12º. Any other value leaves
                ' the label empty, and only the enrolment number may be appended. For example,
                ' Fk_Ano 15, designation "A" and number 7 give "11º - A (nº 7)".
                Select Case turmaAno_1.Fk_Ano
                    Case 14
                        aluno_AnoTurmaNumOrdem_1 = "10º - " & turmaAno_1.Designacao
                    Case 15
                        aluno_AnoTurmaNumOrdem_1 = "11º - " & turmaAno_1.Designacao
                    Case 16
                        aluno_AnoTurmaNumOrdem_1 = "12º - " & turmaAno_1.Designacao
                End Select
                ' The enrolment is looked up for this student in that specific class, not the
                ' class being printed, so the order number matches that year.
                Dim m As New Matricula(ServicoMatricula.DaIDMatriculaAluno(idAluno, aux(0), ""))
                If Not m.IsNew Then
                    If m.NumeroOrdemTurmaHasValue Then
                        aluno_AnoTurmaNumOrdem_1 &= " (nº " & m.NumeroOrdemTurma & ")"
                    End If
                End If
            End If

            ' Same pattern for the second class in the list.
            Dim turmaAno_2 As New Turma(aux(1))
            If Not turmaAno_2.IsNew Then
                Select Case turmaAno_2.Fk_Ano
                    Case 14
                        aluno_AnoTurmaNumOrdem_2 = "10º - " & turmaAno_2.Designacao
                    Case 15
                        aluno_AnoTurmaNumOrdem_2 = "11º - " & turmaAno_2.Designacao
                    Case 16
                        aluno_AnoTurmaNumOrdem_2 = "12º - " & turmaAno_2.Designacao
                End Select
                Dim m As New Matricula(ServicoMatricula.DaIDMatriculaAluno(idAluno, aux(1), ""))
                If Not m.IsNew Then
                    If m.NumeroOrdemTurmaHasValue Then
                        aluno_AnoTurmaNumOrdem_2 &= " (nº " & m.NumeroOrdemTurma & ")"
                    End If
                End If
            End If

            ' Same pattern for the third class in the list.
            Dim turmaAno_3 As New Turma(aux(2))
            If Not turmaAno_3.IsNew Then
                Select Case turmaAno_3.Fk_Ano
                    Case 14
                        aluno_AnoTurmaNumOrdem_3 = "10º - " & turmaAno_3.Designacao
                    Case 15
                        aluno_AnoTurmaNumOrdem_3 = "11º - " & turmaAno_3.Designacao
                    Case 16
                        aluno_AnoTurmaNumOrdem_3 = "12º - " & turmaAno_3.Designacao
                End Select
                Dim m As New Matricula(ServicoMatricula.DaIDMatriculaAluno(idAluno, aux(2), ""))
                If Not m.IsNew Then
                    If m.NumeroOrdemTurmaHasValue Then
                        aluno_AnoTurmaNumOrdem_3 &= " (nº " & m.NumeroOrdemTurma & ")"
                    End If
                End If
            End If
        End If

        ' From here on the data comes from the student's enrolment in the printed class; a result
        ' of 0 leaves every enrolment field blank.
        aluno_IDMatricula = ServicoMatricula.DaIDMatriculaAluno(idAluno, idTurma, "")
        If aluno_IDMatricula <> 0 Then

            Dim m As New Matricula(aluno_IDMatricula)
            If Not m.IsNew AndAlso m.EscalaoAse IsNot DBNull.Value Then
                ' Every "POP" in the stored value is printed as "POC".
                aluno_EscalaoSubsidio = Replace(m.EscalaoAse, "POP", "POC")
            End If
            If m.AlunoComNEEHasValue Then
                ' A stored value is printed as Sim or Não; a missing value stays blank.
                aluno_NecessidadesEducativasEspeciais = If(m.AlunoComNEE, "Sim", "Não")
            End If

            If m.EncarregadoEducacaoHasValue Then
                ' The guardian data comes back as a positional list of strings, read below by
                ' fixed index, with ids converted with CInt.
                Dim dados_ee As List(Of String) = ServicoMatricula.DaDadosEncarregadoEducacao(m.EncarregadoEducacao)
                If dados_ee.Count <> 0 Then

                    Dim xx As New Parentesco_Misi(CInt(dados_ee(0)))
                    If Not xx.IsNew Then
                        aluno_ParentescoEE = xx.Parentesco
                    End If
                    aluno_NomeEE = dados_ee(1)
                    ' Index 8 gives the contact, 10 the email and 2 the address.
                    aluno_ContactoEE = dados_ee(8)
                    aluno_EmailEE = dados_ee(10)
                    aluno_MoradaEE = dados_ee(2)
                    ' Indexes 4, 5 and 6 are joined with spaces to form the postal line.
                    aluno_CodigoPostalEE = dados_ee(4) & " " & dados_ee(5) & " " & dados_ee(6)
                    ' For every id-valued index, 0 means no value and leaves the field blank.
                    ' Birthplace reads index 13 and nationality index 12.
                    If CInt(dados_ee(13)) <> 0 Then
                        Dim naconalidade As New Nacionalidade_Misi(CInt(dados_ee(13)))
                        If Not naconalidade.IsNew Then
                            aluno_NaturalidadeEE = naconalidade.Nacionalidade
                        End If
                    End If
                    If CInt(dados_ee(12)) <> 0 Then
                        Dim naconalidade As New Nacionalidade_Misi(CInt(dados_ee(12)))
                        If Not naconalidade.IsNew Then
                            aluno_NacionalidadeEE = naconalidade.Nacionalidade
                        End If
                    End If

                    ' Index 17 gives academic level, 18 occupation and 19 employment status.
                    If CInt(dados_ee(17)) <> 0 Then
                        aluno_FormacaoAcademicaEE = New FormacaoAcademica_Misi(CInt(dados_ee(17))).FormacaoAcademica
                    End If

                    If CInt(dados_ee(18)) <> 0 Then
                        Dim dd As New Profissao_Misi(CInt(dados_ee(18)))
                        If Not dd.IsNew Then
                            aluno_ProfissaoEE = dd.Profissao
                            Dim classeProf As New ClasseProfissaoMISI(ClasseProfissaoMISI.Columns.CodClasseProf, dd.Classe_Id)
                            If Not classeProf.IsNew Then
                                aluno_AreaProfEE = classeProf.Classe_Profissao
                            End If
                        End If
                    End If
                    If CInt(dados_ee(19)) <> 0 Then
                        aluno_SituacaoEmpregoEE = New SituacaoEmprego_Misi(CInt(dados_ee(19))).SituacaoEmp
                    End If
                End If
            End If

            If m.TemComputadorHasValue Then
                ' A stored value is printed as Sim or Não; a missing value stays blank.
                If m.TemComputador Then aluno_TemComputador = "Sim" Else aluno_TemComputador = "Não"
            End If

            If m.TemInternetHasValue Then
                If m.TemInternet Then aluno_TemInternet = "Sim" Else aluno_TemInternet = "Não"
            End If
        End If

        '-----------------------------------
        'Criar datatable com dados do aluno
        '-----------------------------------
        Dim fotografias As New DataTable
        ' The main report's table receives a one-column, one-row DataTable holding the student's
        ' photo bytes.
        fotografias.Columns.Add("Foto", GetType(System.Byte()))
        Dim foto As New Imagem(Imagem.Fk_AlunoColumn.ColumnName, idAluno)
        ' The photo is looked up by the student foreign-key column, so this row is always added,
        ' even when ImagemX holds no image.
        fotografias.Rows.Add(foto.ImagemX)
        fotografias.AcceptChanges()

        ' Using disposes the report after export; on the menu path only the exported streams
        ' outlive this block.
        Using report As New P072_Ficha_Identificacao_Aluno
            ' Subreport 0 is the header and subreport 1 the footer, and both receive the same logo
            ' table captured in GeraMapa.
            report.Database.Tables(0).SetDataSource(fotografias)
            report.Subreports(0).Database.Tables(0).SetDataSource(_logotiposRelatorios)
            report.Subreports(1).Database.Tables(0).SetDataSource(_logotiposRelatorios)

            ' Formula text is a quoted string literal. Only some values pass through FazTexto
            ' before quoting; the rest are inserted as they are.
            report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(_nomeImpressao) & "'"
            report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _anoLectivoTexto & "'"
            report.DataDefinition.FormulaFields("NomeAluno").Text = "'" & FazTexto(aluno.Nome) & "'"
            report.DataDefinition.FormulaFields("NumProcesso").Text = "'" & aluno.NumeroProcesso & "'"
            ' Only "F" after trimming gives Feminino; anything else, blank included, prints
            ' Masculino.
            report.DataDefinition.FormulaFields("Sexo").Text = "'" & If(Trim(aluno.Sexo) = "F", "Feminino", "Masculino") & "'"
            report.DataDefinition.FormulaFields("DataNascimento").Text = "'" & aluno_DataNascimento & "'"

            report.DataDefinition.FormulaFields("AnoTurmaNumOrdem_1").Text = "'" & FazTexto(aluno_AnoTurmaNumOrdem_1) & "'"
            report.DataDefinition.FormulaFields("AnoTurmaNumOrdem_2").Text = "'" & FazTexto(aluno_AnoTurmaNumOrdem_2) & "'"
            report.DataDefinition.FormulaFields("AnoTurmaNumOrdem_3").Text = "'" & FazTexto(aluno_AnoTurmaNumOrdem_3) & "'"

            report.DataDefinition.FormulaFields("TelefoneAluno").Text = "'" & aluno.TELEFONE1 & "'"
            report.DataDefinition.FormulaFields("TelemovelAluno").Text = "'" & aluno.Telemovel & "'"
            report.DataDefinition.FormulaFields("EmailAluno").Text = "'" & FazTexto(aluno.Email) & "'"

            report.DataDefinition.FormulaFields("Validade_BI").Text = "'" & aluno_Validade_BI & "'"
            report.DataDefinition.FormulaFields("NumCedula").Text = "'" & aluno.Cedula & "'"
            report.DataDefinition.FormulaFields("NumPassaporte").Text = "'" & aluno.Passaporte & "'"
            report.DataDefinition.FormulaFields("Naturalidade").Text = "'" & aluno_Naturalidade & "'"
            report.DataDefinition.FormulaFields("Nacionalidade").Text = "'" & aluno_Nacionalidade & "'"
            report.DataDefinition.FormulaFields("NumFiscal_Aluno").Text = "'" & aluno_NumFiscal_Aluno & "'"

            report.DataDefinition.FormulaFields("NIB").Text = "'" & aluno.Nib & "'"
            report.DataDefinition.FormulaFields("NumBeneficiario").Text = "'" & aluno_NumBeneficiario & "'"
            report.DataDefinition.FormulaFields("SistemaSaude").Text = "'" & aluno_SistemaSaude & "'"

            report.DataDefinition.FormulaFields("ValidadeVacina").Text = "'" & aluno_ValidadeVacina & "'"

            report.DataDefinition.FormulaFields("MoradaAluno").Text = "'" & FazTexto(aluno.Residencia) & "'"

            report.DataDefinition.FormulaFields("CodigoPostal").Text = "'" & FazTexto(aluno_CodigoPostal) & "'"
            report.DataDefinition.FormulaFields("EscalaoSubsidio").Text = "'" & aluno_EscalaoSubsidio & "'"
            report.DataDefinition.FormulaFields("NumElementosAgregadoFamiliar").Text = "'" & aluno_NumElementosAgregadoFamiliar & "'"
            report.DataDefinition.FormulaFields("NecessidadesEducativasEspeciais").Text = "'" & aluno_NecessidadesEducativasEspeciais & "'"

            report.DataDefinition.FormulaFields("LinguaEstrangeira_1").Text = "'" & aluno_LinguaEstrangeira_1 & "'"
            report.DataDefinition.FormulaFields("LinguaEstrangeira_2").Text = "'" & aluno_LinguaEstrangeira_2 & "'"

            report.DataDefinition.FormulaFields("TemComputador").Text = "'" & aluno_TemComputador & "'"
            report.DataDefinition.FormulaFields("TemInternet").Text = "'" & aluno_TemInternet & "'"

            report.DataDefinition.FormulaFields("NomePai").Text = "'" & FazTexto(aluno.Pai) & "'"
            report.DataDefinition.FormulaFields("NaturalidadePai").Text = "'" & aluno_NaturalidadePai & "'"
            report.DataDefinition.FormulaFields("NacionalidadePai").Text = "'" & aluno_NacionalidadePai & "'"
            report.DataDefinition.FormulaFields("ContactoPai").Text = "'" & aluno_ContactoPai & "'"
            report.DataDefinition.FormulaFields("FormacaoAcademicaPai").Text = "'" & aluno_FormacaoAcademicaPai & "'"
            report.DataDefinition.FormulaFields("ProfissaoPai").Text = "'" & aluno_ProfissaoPai & "'"
            report.DataDefinition.FormulaFields("AreaProfPai").Text = "'" & aluno_AreaProfPai & "'"
            report.DataDefinition.FormulaFields("SituacaoEmpregoPai").Text = "'" & aluno_SituacaoEmpregoPai & "'"

            report.DataDefinition.FormulaFields("NomeMae").Text = "'" & FazTexto(aluno.Mae) & "'"
            report.DataDefinition.FormulaFields("NaturalidadeMae").Text = "'" & aluno_NaturalidadeMae & "'"
            report.DataDefinition.FormulaFields("NacionalidadeMae").Text = "'" & aluno_NacionalidadeMae & "'"
            report.DataDefinition.FormulaFields("ContactoMae").Text = "'" & aluno_ContactoMae & "'"
            report.DataDefinition.FormulaFields("FormacaoAcademicaMae").Text = "'" & aluno_FormacaoAcademicaMae & "'"
            report.DataDefinition.FormulaFields("ProfissaoMae").Text = "'" & aluno_ProfissaoMae & "'"
            report.DataDefinition.FormulaFields("AreaProfMae").Text = "'" & aluno_AreaProfMae & "'"
            report.DataDefinition.FormulaFields("SituacaoEmpregoMae").Text = "'" & aluno_SituacaoEmpregoMae & "'"

            report.DataDefinition.FormulaFields("ParentescoEE").Text = "'" & aluno_ParentescoEE & "'"
            report.DataDefinition.FormulaFields("NomeEE").Text = "'" & FazTexto(aluno_NomeEE) & "'"
            report.DataDefinition.FormulaFields("NaturalidadeEE").Text = "'" & aluno_NaturalidadeEE & "'"
            report.DataDefinition.FormulaFields("NacionalidadeEE").Text = "'" & aluno_NacionalidadeEE & "'"
            report.DataDefinition.FormulaFields("ContactoEE").Text = "'" & aluno_ContactoEE & "'"
            report.DataDefinition.FormulaFields("EmailEE").Text = "'" & FazTexto(aluno_EmailEE) & "'"
            report.DataDefinition.FormulaFields("MoradaEE").Text = "'" & FazTexto(aluno_MoradaEE) & "'"
            report.DataDefinition.FormulaFields("CodigoPostalEE").Text = "'" & FazTexto(aluno_CodigoPostalEE) & "'"
            report.DataDefinition.FormulaFields("FormacaoAcademicaEE").Text = "'" & aluno_FormacaoAcademicaEE & "'"
            report.DataDefinition.FormulaFields("ProfissaoEE").Text = "'" & aluno_ProfissaoEE & "'"
            report.DataDefinition.FormulaFields("AreaProfEE").Text = "'" & aluno_AreaProfEE & "'"
            report.DataDefinition.FormulaFields("SituacaoEmpregoEE").Text = "'" & aluno_SituacaoEmpregoEE & "'"

            report.DataDefinition.FormulaFields("SegSocialOuADSE").Text = "'" & aluno_SegSocialOuADSE & "'"
            report.DataDefinition.FormulaFields("NumSegSocialOuADSE").Text = "'" & aluno_NumSegSocialOuADSE & "'"

            report.DataDefinition.FormulaFields("TipoIdentificacao").Text = "'" & aluno_TipoIdentificacao & "'"
            report.DataDefinition.FormulaFields("NumeroIdentificacao").Text = "'" & aluno_NumeroIdentificacao & "'"

            report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P072'"
            report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(_licenciadoNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(_nomeEmpresaNosRelatorios) & "'"
            ' No quotes here: the Boolean becomes "True" or "False", so the formula is a boolean
            ' literal and not a string.
            report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _mostraLicencaNosRelatorios & ""

            ' The menu path keeps each export in _listaPDF for MostrarPDFGerado to package; the
            ' other path delivers this one sheet now.
            If _veioDoMenuRelatorios Then
                Dim Pdf_S As IO.Stream = Nothing

                ' Any _Tipo outside these three cases leaves Pdf_S as Nothing, so nothing is added
                ' for this student.
                Select Case _Tipo
                    Case [Shared].DownloadContentType.Doc
                        Pdf_S = report.ExportToStream(ExportFormatType.WordForWindows)
                    Case [Shared].DownloadContentType.Pdf_Normal
                        Pdf_S = report.ExportToStream(ExportFormatType.PortableDocFormat)
                    Case [Shared].DownloadContentType.Excel
                        Pdf_S = report.ExportToStream(ExportFormatType.Excel)
                End Select

                If Pdf_S IsNot Nothing Then
                    _listaPDF.Add(Pdf_S)
                End If
            Else
                ' This path maps the format through ToCrystalFormat and names the file by
                ' extension. Bus messages get a byte array, while SendFile gets the stream.
                Select Case _Tipo
                    Case [Shared].DownloadContentType.Doc
                        If _send Then
                            SendFile(report.ExportToStream(ToCrystalFormat(_Tipo)), "Ficha_Identificacao.doc", _Tipo)
                        Else
                            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, report.ExportToStream(ToCrystalFormat(_Tipo)).ToByteArray, "Ficha_Identificacao", ".doc", _Tipo))
                        End If
                    Case [Shared].DownloadContentType.Pdf_Normal
                        If _send Then
                            SendFile(report.ExportToStream(ToCrystalFormat(_Tipo)), "Ficha_Identificacao.pdf", _Tipo)
                        Else
                            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, report.ExportToStream(ToCrystalFormat(_Tipo)).ToByteArray, "Ficha_Identificacao", ".pdf", _Tipo))
                        End If
                    Case [Shared].DownloadContentType.Excel
                        If _send Then
                            SendFile(report.ExportToStream(ToCrystalFormat(_Tipo)), "Ficha_Identificacao.xls", _Tipo)
                        Else
                            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, report.ExportToStream(ToCrystalFormat(_Tipo)).ToByteArray, "Ficha_Identificacao", ".xls", _Tipo))
                        End If
                End Select
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Writes a single RGPD access log covering every student given, listing the personal fields
    ''' the sheet exposes.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer), entidadeUtilizador As RGPD_LOG_Entidade)
        ' Column labels recorded in the log as accessed by this report; they name the sheet's
        ' fields, not database columns.
        Dim colunas = New List(Of String) From {
                    "Nome",
                    "Sexo",
                    "Data Nascimento",
                    "Fotografia",
                    "Número Processo",
                    "Passaporte",
                    "Cédula",
                    "Telefone",
                    "Telemóvel",
                    "Email",
                    "Tipo Identificação",
                    "Número Identificação",
                    "Validade Identificação",
                    "NIF",
                    "NIB",
                    "NISS",
                    "Sistema Saúde",
                    "Número Sistema Saúde",
                    "Validade Vacinas",
                    "Naturalidade",
                    "Nacionalidade",
                    "Morada",
                    "Código Postal",
                    "Escalão Abono",
                    "Nº Elementos Agregado Familiar",
                    "NEE",
                    "Tem Computador",
                    "Tem Internet",
                    "Nome (Pai)",
                    "Naturalidade (Pai)",
                    "Nacionalidade (Pai)",
                    "Contacto (Pai)",
                    "Formação Académica (Pai)",
                    "Profissão (Pai)",
                    "Situação Emprego (Pai)",
                    "Nome (Mãe)",
                    "Naturalidade (Mãe)",
                    "Nacionalidade (Mãe)",
                    "Contacto (Mãe)",
                    "Formação Académica (Mãe)",
                    "Profissão (Mãe)",
                    "Situação Emprego (Mãe)",
                    "Nome (EE)",
                    "Parentesco (EE)",
                    "Email (EE)",
                    "Morada (EE)",
                    "Código Postal (EE)",
                    "Naturalidade (EE)",
                    "Nacionalidade (EE)",
                    "Contacto (EE)",
                    "Formação Académica (EE)",
                    "Profissão (EE)",
                    "Situação Emprego (EE)"
                    }
        ' The IP captured in GeraMapa is used, so the log needs no live request context.
        Dim ip As String = _ip

        ' All student ids go into one entity list, so one log entry covers the whole batch.
        Dim listaEntidades = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim logs = New List(Of RGPD_Log)

        ' Joins the short and long report names with "-". For example, a ButtonText of "P072"
        ' gives "P072-Ficha de identificação do aluno".
        Dim nomeRelatorio As String = NomeReduzidoRelatorio + "-" + NomeExtensoRelatorio

        logs.Add(RGPD_Helper.BuildLog(ip, nomeRelatorio, listaEntidades, colunas, entidadeUtilizador))

        ' logs always holds the one entry added above, so the save runs on every call.
        If logs.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(logs)
        End If
    End Sub

End Class
