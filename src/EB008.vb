' Builds the EB008 data-update request report. For one enrolment, or for every enrolled student of
' a class, it gathers identification, address, parent and guardian data into a Construtor, adds
' one page per enrolment, then publishes the document and writes a data-protection access log.
' Control runs from the button click through the PrePrint dialog to Print, which checks the
' session selection and starts an asynchronous task. That task calls GenerateReport once per
' enrolment and DoFinalWork once at the end. GenerateReport and SaveRGPDLog share the
' idAlunoIdMatricula list, which StartPrinting clears before each run.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarServices.EnsinoBasico
Imports Gizmox.WebGUI.Forms.UIElements
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Collections
Imports InovarServices.GLOBAL_

Imports InovarServices.EnumsIgefe
Imports InovarServices
Imports InovarMais.Core.Shared
Imports InovarMais.Core
Imports InovarMais.Core.Model
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarAlunos.Processos.MyProcessDevice
Imports EnsinoBasico.Vars
Imports Relatorios.Profissional
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.RGPD_Helper
Imports MembershipRolesProfiles.Logs.MyLogs
Imports MembershipRolesProfiles.Model
Imports InovarServices.Extensions.SessionGlobalExtentions
Imports System.Drawing.Design
Imports InovarMais.Reporting.Crystal
Imports InovarMais.Reporting.Crystal.CrystalCommon
Imports InovarAlunos.Relatorios
Imports MembershipRolesProfiles
Imports InovarDal.DataAcessFactorys
Imports InovarDal.IdentOrmModel
Imports InovarAlunos.Core
Imports InovarMais.Reporting

Public Class EB008
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' When True, GenerateReport copies the dialog's Observacoes text into the report; otherwise
    ''' the Obs field is left unset.
    ''' </summary>
    Public Property HasObservacoes As Boolean

    ''' <summary>
    ''' Defaults to True; only Print(send) changes it, and DoFinalWork passes it to
    ''' PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled by DoFinalWork after the asynchronous run, so it stays Nothing until the first run
    ''' completes and is replaced on every later run.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Output format and extension are captured from the dialog in StartPrinting; _Tipo is handed
    ''' to AddPage for every page.
    ''' </summary>
    Private _Tipo As InovarMais.Core.Shared.DownloadContentType
    Private _Extensao As String
    ''' <summary>
    ''' Captured in StartPrinting so that SaveRGPDLog, which runs at the end of the task, can record
    ''' the user entity, caller IP and view name.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Holds one (student key, enrolment key) pair per generated page, in page order.
    ''' </summary>
    Private idAlunoIdMatricula As List(Of Tuple(Of Integer, Integer)) = New List(Of Tuple(Of Integer, Integer))


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The long name is the button tooltip text.
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Derived from the runtime type name, so a subclass gets its own short name;
            ' GenerateReport compares this value with "EB008a" and checks it for an "EFA" prefix.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Para utilizar em conjunto com o relatório EB023
    ''' </summary>
    ''' <param name="send">Indica se o Relatório vai H+ ou é retornado</param>

    Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPrint_Click()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so the report is tied to no teaching level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts as False so callers can index any key; only
            ' Turma and Aluno are then switched on.
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each r As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(r) = False
            Next
            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Aluno) = True
            Return result
        End Get
    End Property

    Public Sub New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB008")
        ButtonToolTip = "Pedido de atualização de dados"
        ' The click action opens the PrePrint dialog rather than printing directly.
        SetActionToPrintClick(New Action(AddressOf btPrint_Click))
    End Sub

    Overridable Sub btPrint_Click()
        ' The dialog offers the all-students and guardian-signature options and passes the user's
        ' choices to Print(PrePrintDTO).
        PrePrint.Open(New Action(Of PrePrintDTO)(AddressOf Print), PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.AssinaturaEncEdc)
    End Sub

    Public Sub Print(data As PrePrintDTO)
        ' Printing starts only when no validation warning applies.
        If Not BadDataOn(data.TodosAlunos) Then
            StartPrinting(data)
        End If
        Return
    End Sub

    Private Function BadDataOn(todosAlunos As Boolean) As Boolean
        Dim result As New Dictionary(Of String, Boolean)
        Dim session = SessionHelper.GetFromSession()
        ' Each entry maps a warning text to whether it applies; a class must always be selected.
        result(MyMsg.MyWarnings.NaoSelecionouATurma.GetDescription()) = session.[Report].FK_Turma = 0
        ' A student is required only when the all-students option is off; the check trips if
        ' either the student key or the enrolment key in the session is 0.
        result(MyMsg.MyWarnings.NaoSelecionouOAluno.GetDescription()) = Not todosAlunos AndAlso UiExtensions.IsIn(0, session.[Report].FK_Aluno, session.[Report].FK_Matricula)
        Return Utils.BadDataOn(result)
    End Function

    Private Sub StartPrinting(data As PrePrintDTO)
        Dim session = SessionHelper.GetFromSession()
        _Tipo = data.Formato
        _Extensao = data.Extensao
        ' The session keys seed a single MyData object that every page generation reuses; Config
        ' and PrePrintConfis both refer to the same dialog data.
        Dim taskParam As New MyData(session.[Report].FK_Turma, session.[Report].FK_Matricula, session.[Report].FK_Aluno, data)
        taskParam.PrePrintConfis = data

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' Cleared before each run so the access log covers only the pages of this run.
        idAlunoIdMatricula.Clear()
        Dim asyncTask = New ASyncTask(300, "", Nothing)
        ' The all-students option chooses between iterating the class's enrolled students and
        ' iterating the session's enrolment map. DoFinalWork is passed as the second action; it
        ' publishes the pages and writes the log.
        asyncTask.Run(If(taskParam.PrePrintConfis.TodosAlunos, New Action(Sub() StartPrintTaskTurma(taskParam)), New Action(Sub() StartPrintTask(taskParam))), New Action(Sub() DoFinalWork(taskParam)))
    End Sub
    Private Sub StartPrintTaskTurma(param As MyData)
        Dim service = New MatriculasNovoLayoutService

        ' Each pair is keyed by enrolment, with the student as value. The same MyData instance is
        ' overwritten per pair, so GenerateReport must finish reading the keys before the next
        ' iteration.
        For Each par In service.Get_PKsMatriculaEAlunoDaTurma_Matriculados(param.PK_Turma)
            param.PK_Matricula = par.Key
            param.PK_Aluno = par.Value
            GenerateReport(param)
        Next
    End Sub

    Private Sub StartPrintTask(param As MyData)
        Dim matriculas = param.MySession.Report.Matriculas

        ' The enrolment currently selected in the session is added to the Matriculas map when
        ' absent, so it is printed along with any enrolments already in the map.
        If Not matriculas.ContainsKey(param.MySession.Report.FK_Matricula) Then
            matriculas(param.MySession.Report.FK_Matricula) = param.MySession.Report.FK_Aluno
        End If

        ' Keys are enrolment ids and values are student ids; each entry yields one page.
        For Each matricula In matriculas
            param.PK_Aluno = matricula.Value
            param.PK_Matricula = matricula.Key
            GenerateReport(param)
        Next
    End Sub

    Private Sub DoFinalWork(data As MyData)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' All pages added by GenerateReport are published together under the short report name;
        ' the returned bytes back the PDF property.
        _pdf = PublishWithFileName(_send, data.PrePrintConfis, NomeReduzidoRelatorio)
        ' Logged after publishing, using the pairs collected during page generation.
        SaveRGPDLog(idAlunoIdMatricula)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    Private Sub GenerateReport(param As MyData)
        ' A new Construtor is built for each page; every field below is copied into it, and the
        ' chosen layout receives it through SetConstrutor.
        Dim c = New Global.Relatorios.Alunos.EB008.Construtor()
        Dim serviceUtil As New InovarServices.GLOBAL_.UtilService()
        Dim aluno = New IdentAluno(param.PK_Aluno)

        ' morada
        Dim CodFreguesia = serviceUtil.DaCodFreguesia(serviceUtil.TryGetValue(aluno.Id_Freguesia_Residencia, 0))
        ' Municipality and district codes are prefixes of the parish code: for a parish code
        ' "110608", Mid gives "1106" for the municipality and "11" for the district.
        Dim CodConcelho = Mid(CodFreguesia, 1, 4)
        Dim CodDistrito = Mid(CodFreguesia, 1, 2)

        Dim DF = New DALMISI.Distritos_Misi(serviceUtil.DaIDDistrito(CodDistrito))
        Dim CC = New DALMISI.Concelhos_Misi(serviceUtil.DaIDConcelho(CodConcelho))
        Dim Z = New DALMISI.Freguesias_Misi(serviceUtil.DaIDFreguesia(CodFreguesia))

        Dim Distrito = serviceUtil.TryGetValue(Of String)(DF.Distrito, "")
        Dim Concelho = serviceUtil.TryGetValue(Of String)(CC.Concelho, "")
        Dim Freguesia = serviceUtil.TryGetValue(Of String)(Z.Freguesia, "")

        Dim Genero = "Masculino"
        ' Any value other than "F", including an empty one, prints as Masculino.
        If aluno.Sexo = "F" Then Genero = "Feminino"

        Dim DocIdent = ""
        Dim DataValidadeDocIdent = ""
        Dim TpArquivoIdentificacao = ""

        ' Document precedence is another ID document first, then Bi, then a cedula when the
        ' document type is 2, then a passport when the type is 3. The cedula and passport each
        ' need more than two characters.
        If serviceUtil.TryGetValue(Of String)(aluno.OutroDocIdent, "") <> "" Then
            DocIdent = aluno.OutroDocIdent
        ElseIf aluno.BiHasValue Then
            DocIdent = aluno.Bi.ToString
        ElseIf String.IsNullOrWhiteSpace(DocIdent) AndAlso aluno.Id_TipoDocIdent = 2 AndAlso Not String.IsNullOrWhiteSpace(aluno.Cedula) AndAlso aluno.Cedula.Length > 2 Then
            ' Cedula
            DocIdent = aluno.Cedula
        ElseIf String.IsNullOrWhiteSpace(DocIdent) AndAlso aluno.Id_TipoDocIdent = 3 AndAlso Not String.IsNullOrWhiteSpace(aluno.Passaporte) AndAlso aluno.Passaporte.Length > 2 Then
            ' Passaporte
            DocIdent = aluno.Passaporte
        End If
        ' The archive type and the validity date are printed only when some document number was
        ' found.
        If DocIdent <> "" Then
            If aluno.Id_ArquivoHasValue Then
                TpArquivoIdentificacao = (New DALMISI.ArquivoIdentificacao(aluno.Id_Arquivo)).Descr
            End If

            If aluno.ValidadeDocIdentHasValue Then
                DataValidadeDocIdent = aluno.ValidadeDocIdent.ToShortDateString
            End If
        End If

        ' One Nacionalidade_Misi lookup serves both the birthplace country and the nationality; n
        ' is reused for each query, and missing text becomes "".
        Dim n = New DALMISI.Nacionalidade_Misi(aluno.Id_NaturalidadePais)
        Dim Naturalidade = serviceUtil.TryGetValue(Of String)(n.Nacionalidade, "")
        n = New DALMISI.Nacionalidade_Misi(aluno.Id_Nacionalidade)
        Dim Nacionalidade = serviceUtil.TryGetValue(Of String)(n.Nacionalidade, "")

        Dim codigoPostal = ""

        ' Built as "CP4-CP3 Localidade", so CP4 "1234", CP3 "567" and locality "Vila" give
        ' "1234-567 Vila"; left empty when the student has no postal code id.
        If aluno.Id_Codigo_PostalHasValue Then

            Dim codPostal = serviceUtil.DaDadosCodigoPostal(serviceUtil.TryGetValue(aluno.Id_Codigo_Postal, 0))

            codigoPostal = codPostal.CP4

            codigoPostal &= "-" & codPostal.CP3

            codigoPostal &= " " & codPostal.Localidade

        End If

        Dim temComputador = ""
        Dim temInternet = ""

        ' The default GetDadosMatricula turns a missing flag into False, so an enrolment without
        ' the computer or internet answer prints "Não" rather than a blank.
        Dim matricula = GetDadosMatricula(param.PK_Matricula)
        If matricula.TemComputador.HasValue Then temComputador = If(matricula.TemComputador, "Sim", "Não")
        If matricula.TemInternet.HasValue Then temInternet = If(matricula.TemInternet, "Sim", "Não")
        ' Pai

        n = New DALMISI.Nacionalidade_Misi(aluno.Id_Naturalidade_Pai)
        ' Parent birthplace and nationality use the same lookup as the student's; missing text
        ' becomes "".
        Dim PaiNaturalidade = serviceUtil.TryGetValue(Of String)(n.Nacionalidade, "")
        n = New DALMISI.Nacionalidade_Misi(aluno.Id_Nacionalidade_Pai)
        Dim PaiNacionalidade = serviceUtil.TryGetValue(Of String)(n.Nacionalidade, "")

        ' Mãe
        n = New DALMISI.Nacionalidade_Misi(aluno.Id_Naturalidade_Mae)
        Dim MaeNaturalidade = serviceUtil.TryGetValue(Of String)(n.Nacionalidade, "")

        n = New DALMISI.Nacionalidade_Misi(aluno.Id_Nacionalidade_Mae)
        Dim MaeNacionalidade = serviceUtil.TryGetValue(Of String)(n.Nacionalidade, "")

        ' Profissao;

        Dim PaiProfissao = ""
        Dim MaeProfissao = ""

        ' A parent's profession is looked up only when that parent's code is set.
        If aluno.Codigo_Socio_PaiHasValue Then PaiProfissao = (New DALMISI.Profissao_Misi(aluno.Codigo_Socio_Pai)).Profissao
        If aluno.Codigo_Socio_MaeHasValue Then MaeProfissao = (New DALMISI.Profissao_Misi(aluno.Codigo_Socio_Mae)).Profissao

        ' EE

        Dim EEParentesco = ""
        ' These stay empty when the enrolment has no guardian id.
        Dim EENome = ""
        Dim EETelefone = ""
        Dim EETelemovel = ""
        Dim EENif = ""
        Dim EEEmail = ""
        Dim EENacionalidade = ""
        Dim EENaturalidade = ""
        Dim EEProfissao = ""

        Dim situacaoProfPai As Integer = aluno.Id_SituacaoEmp_Pai
        Dim situacaoProfMae As Integer = aluno.Id_SituacaoEmp_Mae

        ' 0 is not a key in DaCampoProf and -1 is not a key in DaCampoHab, so without a guardian
        ' neither default marks a box.
        Dim situacaoProfEE = 0

        Dim habilitacaoPai = aluno.Codigo_Nivel_Pai
        Dim habilitacaoMae = aluno.Codigo_Nivel_Mae
        Dim habilitacaoEE = -1
        ' EE
        If matricula.IdEE.HasValue Then
            ' Guardian fields come from the EncarregadoEducacao record, and kinship comes from its
            ' Tipo.
            Dim ee = New EncarregadoEducacao(matricula.IdEE)
            Dim P = New DALMISI.Parentesco_Misi(ee.Tipo)
            situacaoProfEE = ee.Fk_SituacaoEmprego
            ' The guardian's employment situation is always copied; the qualification replaces -1
            ' only when it is set.
            If ee.Fk_FormacaoProfissionalHasValue Then habilitacaoEE = ee.Fk_FormacaoProfissional

            EEParentesco = P.Parentesco
            EENome = ee.Nome
            EETelefone = ee.Telefone
            EETelemovel = ee.Telemovel
            EENif = ee.Nif.ToString
            EEEmail = ee.Email
            If ee.Fk_NacionalidadeHasValue Then EENacionalidade = (New DALMISI.Nacionalidade_Misi(ee.Fk_Nacionalidade)).Nacionalidade
            If ee.Fk_NaturalidadeHasValue Then EENaturalidade = (New DALMISI.Nacionalidade_Misi(ee.Fk_Naturalidade)).Nacionalidade
            If ee.Fk_ProfissaoHasValue Then EEProfissao = (New DALMISI.Profissao_Misi(ee.Fk_Profissao)).Profissao
            ' The guardian's residence and postal line are filled only when the guardian has a
            ' postal code id, using the same "CP4-CP3 Localidade" shape as the student's.
            If ee.Fk_CodigoPostalHasValue Then
                Dim codPostalEE = serviceUtil.DaDadosCodigoPostal(serviceUtil.TryGetValue(ee.Fk_CodigoPostal, 0))
                c.ResidenciaEE = ee.Residencia
                c.CodPostalEE = String.Format("{0}-{1} {2}", codPostalEE.CP4, codPostalEE.CP3, codPostalEE.Localidade)
            End If

            ' Consent codes from the factory are joined with "; " into one field; with no
            ' consents, the field is left unset.
            Dim EEConsentimentos = ConsentimentoFactory.GetByEE(ee.Pk_EncarregadoEducacao, 2)
            c.EnquadramentoEE = ee.CodigoEnquadramento
            If EEConsentimentos.Any() Then
                c.ConsentimentoEE = String.Join("; ", EEConsentimentos.Select(Function(x) x.CodigoConsentimento).ToList())
            End If

            ' Legends for every framework option, and for the guardian's consents, are appended to
            ' the Construtor's legend lists.
            Enquadramento.Lista().ForEach(Sub(x) c.LegendaEnquadramento.Add(New SubLegenda.Legenda(x.Id, x.Descricao)))
            Consentimento.Lista(EEConsentimentos.Select(Function(x) x.CodigoConsentimento).ToList()).ForEach(Sub(x) c.LegendaConsentimento.Add(New SubLegenda.Legenda(x.Id, x.Descricao)))
        End If


        Dim servSocial = ""
        If aluno.Id_Servico_SocialHasValue Then servSocial = New DALMISI.SistemaSaude(aluno.Id_Servico_Social).Nome

        ' SubsidioNumero goes to NumSS when SubsidioEntidade is 2 and to NumCGA when it is 3;
        ' other values leave both unset.
        If aluno.SubsidioEntidade = 2 Then c.NumSS = aluno.SubsidioNumero
        If aluno.SubsidioEntidade = 3 Then c.NumCGA = aluno.SubsidioNumero


        c.TCEC = temComputador
        c.TIEC = temInternet
        c.Escola = GetNomeEscola(param.PK_Turma)
        c.NumProcesso = aluno.NumeroProcesso
        c.Nome = aluno.Nome
        c.Sexo = Genero
        c.DataNascimento = aluno.Nascimento
        c.NIF = aluno.NFiscal
        c.CC = DocIdent
        c.ArquivoIdentificacao = TpArquivoIdentificacao
        c.Validade = DataValidadeDocIdent
        c.NumCedula = aluno.Cedula
        c.NumPassaporte = aluno.Passaporte
        c.Naturalidade = Naturalidade
        c.Nacionalidade = Nacionalidade
        c.Residencia = aluno.Residencia
        c.CodigoPostal = codigoPostal
        c.Morada_Distrito = Distrito
        c.Freguesia = Freguesia
        c.Morada_Concelho = Concelho
        c.Telefone = aluno.TELEFONE1
        c.Telemovel = aluno.Telemovel
        c.EMAIL = aluno.Email

        ' matricula
        c.TCEC = temComputador
        c.TIEC = temInternet

        ' Pai
        c.NomePai = aluno.Pai
        ' Mobile and landline are joined by " / "; an empty part still keeps the separator, so
        ' mobile "912" with no landline gives "912 / ".
        c.TelefonePai = String.Join(" / ", aluno.Telemovel_Pai, aluno.TELEFONE2)
        c.NIFPai = aluno.NFiscalPAI
        c.NacionalidadePai = PaiNacionalidade
        c.NaturalidadePai = PaiNaturalidade
        c.ProfissaoPai = PaiProfissao

        ' Mãe
        c.NomeMae = aluno.Mae
        c.TelefoneMae = String.Join(" / ", aluno.Telemovel_Mae, aluno.TELEFONE3)
        c.NIFMae = aluno.NFiscalMAE
        c.NacionalidadeMae = MaeNacionalidade
        c.NaturalidadeMae = MaeNaturalidade
        c.ProfissaoMae = MaeProfissao

        ' EE
        c.GrauParentescoEE = EEParentesco
        c.NomeEE = EENome
        ' Built the same way for the guardian, with the mobile first.
        c.TelefoneEE = String.Join(" / ", EETelemovel, EETelefone)

        c.NIFEE = EENif
        c.NacionalidadeEE = EENacionalidade
        c.NaturalidadeEE = EENaturalidade
        c.ProfissaoEE = EEProfissao

        c.SistemaSaude = servSocial

        c.NumBeneficiario = aluno.N_Benef
        c.EmailPai = aluno.Email_Pai
        c.EmailMae = aluno.Email_Mae
        c.EmailEE = EEEmail

        ' The guardian-signature choice comes straight from the dialog.
        c.ImprimirAssEE = param.Config.AssinaturaEncEdc

        c.ResidenciaMae = aluno.MoradaMae
        c.ResidenciaPai = aluno.MoradaPai

        Dim CodPostalMae = ""
        ' Parent postal lines use " - " with spaces, unlike the student's. Each code part is added
        ' only when not blank, but the locality is always appended after a space. CP4 "1234", CP3
        ' "567" and locality "Vila" give "1234 - 567 Vila", and all-empty data gives " ".
        If Not String.IsNullOrWhiteSpace(aluno.CP4Mae) Then CodPostalMae = aluno.CP4Mae
        If Not String.IsNullOrWhiteSpace(aluno.CP3Mae) Then CodPostalMae &= " - " & aluno.CP3Mae
        CodPostalMae &= " " & aluno.CPLocalidadeMae

        Dim CodPostalPai = ""
        If Not String.IsNullOrWhiteSpace(aluno.CP4Pai) Then CodPostalPai = aluno.CP4Pai
        If Not String.IsNullOrWhiteSpace(aluno.CP3Pai) Then CodPostalPai &= " - " & aluno.CP3Pai
        CodPostalPai &= " " & aluno.CPLocalidadePai

        c.CodPostalMae = CodPostalMae
        c.CodPostalPai = CodPostalPai
        c.EntidadeEmpregadoraMae = aluno.EntidadeEmpregadoraMae
        c.EntidadeEmpregadoraPai = aluno.EntidadeEmpregadoraPai

        ' Each helper maps a code to a Construtor property name ending in Pai, Mae or EE, or to ""
        ' for an unlisted code, and empty names are dropped. For example, situacaoProfMae 4 and
        ' habilitacaoMae 8 yield "DesemprMae" and "LicenMae".
        Dim listaStringsProfissao = {DaCampoProf(situacaoProfPai, "Pai"), DaCampoProf(situacaoProfMae, "Mae"), DaCampoProf(situacaoProfEE, "EE"),
                                   DaCampoHab(habilitacaoPai, "Pai"), DaCampoHab(habilitacaoMae, "Mae"), DaCampoHab(habilitacaoEE, "EE")}.Where(Function(x) x <> "").ToList
        ' Each listed name marks the checkbox property of that name with "X".
        atribuirCoisas(listaStringsProfissao, c)

        If HasObservacoes Then
            c.Obs = param.Config.Observacoes
        End If

        ' A school-specific rule, looked up by the school NIF, hides the travel section and can
        ' select an extra layout below.
        Dim ehColegioSJSyvadex As Boolean = SingularCases.GetManager(param.MyApp.Escola.NIF).ColegioSaoJoaoSyvadex()

        c.ExibirDeslocacao = Not ehColegioSJSyvadex

        Dim nomeRelatorio = Me.NomeReduzidoRelatorio
        ' "EFA" becomes "CET" only in the printed report id; the "EB008a" comparison below still
        ' uses the unmodified short name.
        If (nomeRelatorio.StartsWith("EFA") AndAlso EFACursoFactory.TurmaIsCET(param.PK_Turma)) Then nomeRelatorio = nomeRelatorio.Replace("EFA", "CET")
        c.IDRelatorio = nomeRelatorio

        c.ImprimeRelatorioEB008a = Me.NomeReduzidoRelatorio = "EB008a"

        Dim rpt As Global.Relatorios.Alunos.IRelatoriosEB008
        ' A fixed school NIF selects its own layout first. Otherwise, the school-specific rule
        ' together with the EB008a name selects a layout that also lists siblings for the current
        ' school year and emergency contacts; all other cases use the standard layout.
        If param.MyApp.Escola.NIF = "500209863" Then
            rpt = New Global.Relatorios.Alunos.EB008SELSATEC.Relatorio()
        ElseIf (ehColegioSJSyvadex AndAlso c.ImprimeRelatorioEB008a) Then
            Dim rptSJSyvadex = New Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio()
            rptSJSyvadex.PreencheTabelaIrmaos(DaListaIrmaosParaEB008aSJSyvadex(param.PK_Aluno, param.MySession.AnoLectivo.Inteiro))
            rptSJSyvadex.PreencheTabelaContactos(DaListaContactosParaEB008aSJSyvadex(param.PK_Aluno))
            rpt = rptSJSyvadex
        Else
            rpt = New Global.Relatorios.Alunos.EB008.Relatorio()
        End If

        ' The pair is recorded only after its page is added, so the access log matches the pages
        ' actually built.
        rpt.SetConstrutor(c)
        AddPage(rpt, _Tipo, False)
        idAlunoIdMatricula.Add(Tuple.Create(param.PK_Aluno, param.PK_Matricula))
    End Sub

    ''' <summary>
    ''' Overridable so a subclass can supply enrolment data another way; by default, a missing
    ''' guardian becomes 0 and missing computer or internet flags become False.
    ''' </summary>
    Overridable Function GetDadosMatricula(idMatricula As Integer) As MyMatricula
        Dim matricula = New Matricula(idMatricula)
        Dim EE As Integer? = If(matricula.Fk_EncarregadoEducacaoHasValue, matricula.Fk_EncarregadoEducacao, 0)
        Dim TemComputador As Boolean? = If(matricula.TemComputadorHasValue, matricula.TemComputador, False)
        Dim TemInternet As Boolean? = If(matricula.TemInternetHasValue, matricula.TemInternet, False)
        Return New MyMatricula(EE, TemComputador, TemInternet)
    End Function

    ''' <summary>
    ''' Overridable; resolves the school name from the class key.
    ''' </summary>
    Overridable Function GetNomeEscola(idTurma As Integer) As String
        Return (New EscolaService()).DaNomeEscolaPelaTurma(idTurma)
    End Function

    ''' <summary>
    ''' Codes 8 and 9 both map to Outra; any code not listed, including 0, returns "" through Try.
    ''' </summary>
    Private Function DaCampoProf(idSituacaoEmprego As Integer, ator As String) As String
        Return New Dictionary(Of Integer, String)() From
            {
                {1, "TrabContaOutrem" & ator},
                {2, "TrabContaPropriaIsolado" & ator},
                {3, "TrabContaPropriaEmpregador" & ator},
                {4, "Desempr" & ator},
                {5, "Estudan" & ator},
                {6, "Domestico" & ator},
                {7, "Reformado" & ator},
                {8, "Outra" & ator},
                {9, "Outra" & ator}
            }.[Try](idSituacaoEmprego, "")
    End Function
    ''' <summary>
    ''' Codes 12 and 13 both map to OutraHab; 4, 11 and negative codes are absent, so they mark
    ''' nothing.
    ''' </summary>
    Private Function DaCampoHab(idSituacaoEmprego As Integer, ator As String) As String
        Return New Dictionary(Of Integer, String)() From
            {
                {0, "SemHab" & ator},
                {1, "PrimeiroCiclo" & ator},
                {2, "SegundoCiclo" & ator},
                {3, "TerceiroCiclo" & ator},
                {5, "Sec" & ator},
                {6, "PosGrad" & ator},
                {7, "Bachar" & ator},
                {8, "Licen" & ator},
                {9, "Mestr" & ator},
                {10, "Dout" & ator},
                {12, "OutraHab" & ator},
                {13, "OutraHab" & ator}
            }.[Try](idSituacaoEmprego, "")
    End Function
    ''' <summary>
    ''' Este método faz match das propriedades da construtoras com as strings. Em em caso afirmativo, define a propriedade da construtora a passada
    ''' </summary>
    ''' <param name="lDados">Lista de strings que coincidem com variáveis do construtor.</param>
    ''' <param name="construtor">Tem de ser responsável para passar por referência para efeitos da afetação de propriedades!</param>
    Private Sub atribuirCoisas(lDados As IEnumerable(Of String), ByRef construtor As Global.Relatorios.Alunos.EB008.Construtor)
        ' Each public property whose name is in lDados and that is writable is set to the string
        ' "X". Names are compared case-sensitively, so renaming a Construtor property stops it
        ' being marked, and a matching property that is not a String would make SetValue throw.
        Dim campos As System.Reflection.PropertyInfo() = construtor.[GetType]().GetProperties()
        For Each campo As System.Reflection.PropertyInfo In campos

            If lDados.Contains(campo.Name.ToString()) AndAlso construtor.[GetType]().GetProperty(campo.Name).CanWrite Then
                construtor.[GetType]().GetProperty(campo.Name).SetValue(construtor, "X", Nothing)
            End If
        Next
    End Sub

    Private Function DaListaIrmaosParaEB008aSJSyvadex(fkAluno As Integer, anoLetivo As Integer) As List(Of Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio.Irmao)
        Dim lista As New List(Of Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio.Irmao)
        ' Siblings for the given school year are ordered by process number and become table rows,
        ' with the number as text.
        For Each irmao In InovarServices.GLOBAL_.AlunoService.DaListaIrmaosAlunoDetalhada(fkAluno, anoLetivo).OrderBy(Function(x) x.NumeroProcesso)
            lista.Add(New Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio.Irmao With {.Nome = irmao.NomeAlunoRelacionado, .NumeroProcesso = irmao.NumeroProcesso.ToString()})
        Next
        Return lista
    End Function

    Private Function DaListaContactosParaEB008aSJSyvadex(fkAluno As Integer) As List(Of Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio.ContactoUrgente)
        Dim lista As New List(Of Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio.ContactoUrgente)
        ' Emergency contacts are sorted by kinship key and then by name.
        For Each contacto In InovarServices.GLOBAL_.AlunoService.DaListaContactosUrgentesAluno(fkAluno).OrderBy(Function(x) x.FK_Parentesco).ThenBy(Function(x) x.NomeContacto)
            lista.Add(New Global.Relatorios.Alunos.EB008CJSyvadex.Relatorio.ContactoUrgente With {.Nome = contacto.NomeContacto, .Contacto = contacto.Contacto, .Parentesco = contacto.Parentesco})
        Next
        Return lista
    End Function

    ''' <summary>
    ''' The task parameter: PK_Turma is fixed at construction, while PK_Matricula and PK_Aluno are
    ''' rewritten for each page.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Config As PrePrintDTO

        Sub New(pkTurma As Integer, pkMatricula As Integer, pkAluno As Integer, config As PrePrintDTO)
            _PK_Turma = pkTurma
            PK_Matricula = pkMatricula
            PK_Aluno = pkAluno

            Me.Config = config
        End Sub

        Private _PK_Turma As Integer
        Public ReadOnly Property PK_Turma As Integer
            Get
                Return _PK_Turma
            End Get
        End Property

        Private _PK_Matricula As Integer
        Public Property PK_Matricula As Integer
            Get
                Return _PK_Matricula
            End Get
            Set
                _PK_Matricula = Value
            End Set
        End Property

        Private _PK_Aluno As Integer
        Property PK_Aluno As Integer
            Get
                Return _PK_Aluno
            End Get
            Set
                _PK_Aluno = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds the enrolment facts GenerateReport needs; each value is nullable, and GenerateReport
    ''' prints a null computer or internet flag as a blank.
    ''' </summary>
    Public Class MyMatricula

        Public Property IdEE As Integer?
            Get
                Return m_IdEE
            End Get
            Set(value As Integer?)
                m_IdEE = value
            End Set
        End Property
        Private m_IdEE As Integer?

        Public Property TemComputador As Boolean?
            Get
                Return m_TemComputador
            End Get
            Set(value As Boolean?)
                m_TemComputador = value
            End Set
        End Property
        Private m_TemComputador As Boolean?

        Public Property TemInternet As Boolean?
            Get
                Return m_TemInternet
            End Get
            Set(value As Boolean?)
                m_TemInternet = value
            End Set
        End Property
        Private m_TemInternet As Boolean?

        Public Sub New()

        End Sub

        Public Sub New(idEE As Integer?, temComputador As Boolean?, temInternet As Boolean?)
            Me.IdEE = idEE
            Me.TemComputador = temComputador
            Me.TemInternet = temInternet
        End Sub

    End Class


    Private Sub SaveRGPDLog(idAlunoIdMatricula As List(Of Tuple(Of Integer, Integer)))
        ' Nothing is logged when no page was generated.
        If idAlunoIdMatricula.HasItems() Then
            Dim camposEE = New List(Of String) From {"Data de nascimento", "Doc. Ident", "NIF", "NISS", "Morada", "Contactos"}
            Dim camposOutros = New List(Of String) From {"NIF", "Morada", "Contactos"}
            ' Enrolments are loaded once per distinct enrolment key, then guardians once per
            ' distinct guardian key, before the pairs are mapped.
            Dim hashMapMatriculas = InovarServices.EnsinoBasico.UtilService.HashMatricula(idAlunoIdMatricula.Distinct(Function(x) x.Item2))
            Dim hashEEs = InovarServices.EnsinoBasico.UtilService.HashEncEdc(hashMapMatriculas.Values.Distinct(Function(x) x.Fk_EncarregadoEducacao))
            ' For each pair, the guardian key comes from its enrolment, or from a default
            ' Matricula when the enrolment is not found. The guardian counts as eeProprio when its
            ' Tipo is 9, and each pair becomes one IdsAlunoMatricula tagged as basic education.
            Dim entidades = idAlunoIdMatricula.Select(Function(ids) New With {ids, .fkEncEdu = hashMapMatriculas.[Try](ids.Item2, New Matricula()).Fk_EncarregadoEducacao}) _
                                              .Select(Function(a) New With {a, .eeProprio = hashEEs.[Try](a.fkEncEdu, New EncarregadoEducacao()).Tipo = 9}) _
                                              .Select(Function(a) New IdsAlunoMatricula(a.a.ids.Item1, a.a.ids.Item2, a.a.fkEncEdu, a.eeProprio, AppItem.EnsinoBasico)).ToList()
            GetEntidadesAlunos(entidades, True, False, True, True, True, True)

            ' The student entity is logged with the camposEE field list, while all three guardian
            ' kinds use camposOutros.
            Dim mapCampos = New Dictionary(Of TipoEntidadeRGPD, List(Of String)) From {{TipoEntidadeRGPD.Aluno, camposEE}, {TipoEntidadeRGPD.EEProprio, camposOutros}, {TipoEntidadeRGPD.EENaoProprio, camposOutros},
                                                              {TipoEntidadeRGPD.EEAluno, camposOutros}}

            SaveRGPDLogAlunosMatriculas(entidades, True, False, True, True, True, True, _ip, "InovarAlunos", _vista, _entUtilizador, mapCampos)
        End If
    End Sub

End Class
