' Builds the individual student record report as a Telerik report, one page per student, and logs
' which sensitive personal data was shown. Clicking the button runs the parameterless Print, which
' checks that a student is selected, records the user, IP and view name, and opens the PrePrint
' options dialog. The dialog calls Print(conf), which starts an asynchronous task: PrintASync adds
' one ImprimeMapa021 page per student and then writes the RGPD access log, and PublishReport turns
' the pages into the bytes exposed by PDF. The fields captured in Print are read later by
' SaveRGPDLog, so that call must come first.
Imports Telerik.Reporting
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Dates
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Collections.Lists
Imports InovarMais.Core.Extensions.Collections.Dictionaries
Imports InovarMais.Core.Extensions.Images
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports Relatorios.Alunos

''' <summary>
''' Report button that also implements IAmReportButton, so the same Print flow can be started from
''' code through Print(send) as well as from a click.
''' </summary>
Public Class EB021
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName when the report is published; it stays True unless Print(send)
    ''' sets it first.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the published document bytes, assigned only in PublishReport after the asynchronous
    ''' pages are done.
    ''' </summary>
    Private _pdf As Byte()

    ''' <summary>
    ''' Set in the parameterless Print before the dialog opens, because SaveRGPDLog runs later
    ''' inside the asynchronous task and reads these three fields.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The button caption comes from the certification helper, given the type name and the
        ' report code.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB021")
        ButtonToolTip = "Ficha Individual do Aluno"
        ' Wires the click to the parameterless Print, which is where the dialog flow starts.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The short name passes the current ButtonText back through the same certification
            ' helper. It is used as the report id, the output file name and part of the RGPD view
            ' name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Store the flag first, so PublishReport sees it when the asynchronous task finishes.
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array, so the report declares no education levels.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value gets an entry set to False, so callers can index any
            ' key, and then only Turma, Aluno and Alunos are switched on.
            Dim x = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                x(val) = False
            Next
            x(ReportDataNeeded.Turma) = True
            x(ReportDataNeeded.Aluno) = True
            x(ReportDataNeeded.Alunos) = True
            Return x
        End Get
    End Property

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        ' A selection counts as valid if it holds at least one enrolment or a single student id.
        ' Only when both are missing does the user get a warning, and nothing else runs.
        Dim _sessionHelper = SessionHelper.GetFromSession
        ' ---------------------------------------------------------------------------------------------------
        If _sessionHelper.Report.Matriculas.Count = 0 AndAlso _sessionHelper.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"

        ' With several enrolments selected, the dialog offers only the output format. Otherwise it
        ' also offers the option to print every student in the class.
        If _sessionHelper.Report.Matriculas.Count > 1 Then
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_Excel)
        Else
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_Excel)
        End If
    End Sub

    ''' <summary>
    ''' State handed to the asynchronous task: the dialog options and the id of the student being
    ''' rendered. The session data comes from the DTOReport base as MySession.
    ''' </summary>
    Public Class MyData
        Inherits DTOReport
        Public Property Config As PrePrintDTO
        Public Property PK_Aluno As Integer
    End Class

    Private Sub Print(conf As PrePrintDTO)
        ' One MyData instance is shared by every page. PrintASync overwrites PK_Aluno before each
        ' ImprimeMapa021 call.
        Dim Data As New MyData With {.Config = conf}

        Dim _wt As New ASyncTask(300)                                                   ' <-- Cria a tarefa asíncrona
        ' Runs PrintASync with Data in the background and then calls PublishReport with the same
        ' conf to produce the final file.
        _wt.Run(AddressOf PrintASync, Data, AddressOf PublishReport, conf)
    End Sub

    Private Sub PrintASync(data As MyData)
        Dim idAlunoIdMatricula = New List(Of Tuple(Of Integer, Integer))

        If data.Config.TodosAlunos Then
            For Each cl As Matricula In (New MatriculaCollection).Where(Matricula.Columns.Fk_Turma, data.MySession.Report.FK_Turma).Load
                ' PK_Aluno must be set before ImprimeMapa021, because that method reads the
                ' student id only from data.
                data.PK_Aluno = cl.Fk_Aluno
                AddPage(ImprimeMapa021(data), data.Config.Formato)
                idAlunoIdMatricula.Add(Tuple.Create(cl.Fk_Aluno, cl.Pk_Matricula))
            Next
        Else
            ' In Report.Matriculas the key is the enrolment id and the value is the student id, so
            ' the tuple is built as (value, key) to keep the (student, enrolment) order.
            For Each kvp In data.MySession.Report.Matriculas
                data.PK_Aluno = kvp.Value
                AddPage(ImprimeMapa021(data), data.Config.Formato)
                idAlunoIdMatricula.Add(Tuple.Create(kvp.Value, kvp.Key))
            Next
        End If

        ' Logging happens once, after all pages, with every student/enrolment pair that was
        ' rendered.
        SaveRGPDLog(idAlunoIdMatricula)
    End Sub

    Private Sub PublishReport(conf As PrePrintDTO)
        ' Publishes the pages added by PrintASync with the chosen format and extension, named by
        ' the short report name, and keeps the bytes for the PDF property.
        _pdf = PublishWithFileName(_send, conf.Formato, conf.Extensao, NomeReduzidoRelatorio)
    End Sub

    ''' <summary>
    ''' Gathers one student's identity, parent, guardian and enrolment data into text fields and
    ''' builds the report page. Every lookup falls back to an empty string, or to "Não"/"Feminino"
    ''' where noted, when the id is missing or no record matches.
    ''' </summary>
    Public Function ImprimeMapa021(data As MyData) As IReportDocument
        Dim u = New GLOBAL_.UtilService
        Dim MCService = New InovarServices.EnsinoBasico.MatriculaService
        Dim AlunoSvc = New GLOBAL_.AlunoService
        Dim EscolaSvc = New GLOBAL_.EscolaService
        Dim TurmaSvc = New InovarServices.EnsinoBasico.TurmaService

        ' Loads the student identity record whose ids drive every lookup below.
        Dim iA = New IdentAluno(data.PK_Aluno)

        ' Defaults used when no data is found: sex shows "Feminino" unless Sexo is exactly "M",
        ' and the special-needs field stays "Não" unless the enrolment says otherwise.
        Dim sexo As String = "Feminino"
        Dim arquivoIdentificacao As String = ""
        Dim NaturalidadeConcelho As String = ""
        Dim NaturalidadeFreguesia As String = ""
        Dim Nacionalidade As String = ""
        Dim NacionalidadeDeNascimento As String = ""
        Dim Nacionalidade_NaturalidadePai As String = ""
        Dim Nacionalidade_NacionalidadePai As String = ""
        Dim FormacaoAcademicaPai As String = ""
        Dim ProfissaoPai As String = ""
        Dim SituacaoEmpregoPai As String = ""
        Dim Nacionalidade_NaturalidadeMae As String = ""
        Dim Nacionalidade_NacionalidadeMae As String = ""
        Dim FormacaoAcademicaMae As String = ""
        Dim ProfissaoMae As String = ""
        Dim SituacaoEmpregoMae As String = ""

        Dim RequerEducacaoEspecial As String = "Não"
        Dim CodigoPostal = ""
        Dim ServicoSaude As String = ""

        Dim OValidadeDocumentoAluno As String = ""
        If iA.ValidadeDocIdentHasValue Then OValidadeDocumentoAluno = iA.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded

        ' Naturalides / Nacionalidades
        If iA.Id_NaturalidadeHasValue() Then
            Dim naciNaturalidadeAluno As New Nacionalidade_Misi(iA.Id_NaturalidadePais)
            ' IsNew means no row matched the id, so the text stays empty. The same pattern repeats
            ' for each parent lookup below.
            If Not naciNaturalidadeAluno.IsNew Then
                Nacionalidade = naciNaturalidadeAluno.Nacionalidade
            End If
        End If
        If iA.Id_NacionalidadeHasValue Then
            Dim naciNaturalidadeAluno As New Nacionalidade_Misi(iA.Id_Nacionalidade)
            If Not naciNaturalidadeAluno.IsNew Then
                NacionalidadeDeNascimento = naciNaturalidadeAluno.Nacionalidade
            End If
        End If
        If iA.Id_Naturalidade_PaiHasValue() Then
            Dim naciNaturalidadePai As New Nacionalidade_Misi(iA.Id_Naturalidade_Pai)
            If Not naciNaturalidadePai.IsNew Then
                Nacionalidade_NaturalidadePai = naciNaturalidadePai.Nacionalidade
            End If
        End If
        If iA.Id_Nacionalidade_PaiHasValue() Then
            Dim naciNacionalidadePai As New Nacionalidade_Misi(iA.Id_Nacionalidade_Pai)
            If Not naciNacionalidadePai.IsNew Then
                Nacionalidade_NacionalidadePai = naciNacionalidadePai.Nacionalidade
            End If
        End If
        If iA.Codigo_Nivel_PaiHasValue() Then
            Dim FormacaoPai As New FormacaoAcademica_Misi(iA.Codigo_Nivel_Pai)
            If Not FormacaoPai.IsNew Then
                FormacaoAcademicaPai = FormacaoPai.FormacaoAcademica
            End If
        End If
        If iA.Codigo_Socio_PaiHasValue() Then
            Dim ProfPai As New Profissao_Misi(iA.Codigo_Socio_Pai)
            If Not ProfPai.IsNew Then
                ProfissaoPai = ProfPai.Profissao
            End If
        End If
        If iA.Id_SituacaoEmp_PaiHasValue() Then
            Dim SituacaoPai As New SituacaoEmprego_Misi(iA.Id_SituacaoEmp_Pai)
            If Not SituacaoPai.IsNew Then
                SituacaoEmpregoPai = SituacaoPai.SituacaoEmp
            End If
        End If

        If iA.Id_Naturalidade_MaeHasValue() Then
            Dim naciNaturalidadeMae As New Nacionalidade_Misi(iA.Id_Naturalidade_Mae)
            If Not naciNaturalidadeMae.IsNew Then
                Nacionalidade_NaturalidadeMae = naciNaturalidadeMae.Nacionalidade
            End If
        End If
        If iA.Id_Nacionalidade_MaeHasValue() Then
            Dim naciNacionalidadeMae As New Nacionalidade_Misi(iA.Id_Nacionalidade_Mae)
            If Not naciNacionalidadeMae.IsNew Then
                Nacionalidade_NacionalidadeMae = naciNacionalidadeMae.Nacionalidade
            End If
        End If
        If iA.Codigo_Nivel_MaeHasValue() Then
            Dim FormacaoMae As New FormacaoAcademica_Misi(iA.Codigo_Nivel_Mae)
            If Not FormacaoMae.IsNew Then
                FormacaoAcademicaMae = FormacaoMae.FormacaoAcademica
            End If
        End If
        If iA.Codigo_Socio_MaeHasValue() Then
            Dim ProfMae As New Profissao_Misi(iA.Codigo_Socio_Mae)
            If Not ProfMae.IsNew Then
                ProfissaoMae = ProfMae.Profissao
            End If
        End If
        If iA.Id_SituacaoEmp_MaeHasValue() Then
            Dim SituacaoMae As New SituacaoEmprego_Misi(iA.Id_SituacaoEmp_Mae)
            If Not SituacaoMae.IsNew Then
                SituacaoEmpregoMae = SituacaoMae.SituacaoEmp
            End If
        End If

        If iA.Sexo = "M" Then sexo = "Masculino"

        Dim odia As String = ""
        Dim oDataEmissao As String = ""
        Dim oTipodocIdent As String = ""
        ' OutroDocIdent takes precedence over Bi: when it is non-empty, its number and its own
        ' document type are shown. Otherwise Bi is used with document type 1, and with neither,
        ' both fields stay empty.
        If u.TryGetValue(iA.OutroDocIdent, "") <> "" Then
            odia = iA.OutroDocIdent
            oTipodocIdent = u.DaTipoIdentificacao(iA.Id_TipoDocIdent)
        ElseIf iA.BiHasValue Then
            odia = iA.Bi
            oTipodocIdent = u.DaTipoIdentificacao(1)
        End If
        If iA.Data_BiHasValue Then
            oDataEmissao = iA.Data_Bi
        End If

        If iA.Id_ArquivoHasValue() Then
            Dim AIdentificacao As New ArquivoIdentificacao(iA.Id_Arquivo)
            If Not AIdentificacao.IsNew Then
                arquivoIdentificacao = AIdentificacao.Descr
            End If
        End If

        ' TryGetValue with "" turns null or missing values into empty strings, so the report never
        ' receives nulls for these numbers.
        Dim cedula = u.TryGetValue(iA.Cedula, "")
        Dim Passaporte = u.TryGetValue(iA.Passaporte, "")
        Dim nFiscal = u.TryGetValue(iA.NFiscal, "")
        Dim nBeneficiario = u.TryGetValue(iA.N_Benef, "")

        If iA.Id_Servico_SocialHasValue() Then
            Dim ServicoSaudeIts As New SistemaSaude(iA.Id_Servico_Social)
            If Not ServicoSaudeIts.IsNew Then
                ServicoSaude = ServicoSaudeIts.Nome
            End If
        End If

        Dim nfiscalpai = u.TryGetValue(iA.NFiscalPAI, "")
        ' Mobile and second phone are always joined with " / ", so one missing value still leaves
        ' the separator; for example, mobile "A" and no phone gives "A / ".
        Dim tlm_tel_Pai = String.Join(" / ", u.TryGetValue(iA.Telemovel_Pai, ""), u.TryGetValue(iA.TELEFONE2, ""))

        Dim nfiscalmae = u.TryGetValue(iA.NFiscalMAE, "")
        Dim tlm_tel_Mae = String.Join(" / ", u.TryGetValue(iA.Telemovel_Mae, ""), u.TryGetValue(iA.TELEFONE3, ""))

        Dim Nelem = u.TryGetValue(iA.NElementosAgregado, "")

        ' The postal code is formatted as "CP4-CP3 Localidade"; for example, parts 1000, 001 and
        ' Lisboa give "1000-001 Lisboa".
        Dim dados = u.DaDadosCodigoPostal(u.TryGetValue(iA.Id_Codigo_Postal, ""))
        CodigoPostal = dados.CP4
        CodigoPostal &= "-" & dados.CP3
        CodigoPostal &= " " & dados.Localidade

        ' The municipality code is the first four characters of the parish code; for example,
        ' parish "110608" gives municipality "1106".
        Dim codigoFreg = u.DaCodFreguesia(u.TryGetValue(iA.Id_Naturalidade, 0))
        Dim codConcelho = Mid(codigoFreg, 1, 4)
        Dim reg = Mid(codigoFreg, 1, 2)


        ' Municipality and parish names come from these ids and stay empty when no record matches.
        Dim objConcelho = New Concelhos_Misi(u.DaIDConcelho(codConcelho))
        Dim objFreg = New Freguesias_Misi(u.DaIDFreguesia(codigoFreg))
        If Not objConcelho.IsNew Then
            NaturalidadeConcelho = objConcelho.Concelho
        End If
        If Not objFreg.IsNew Then
            NaturalidadeFreguesia = objFreg.Freguesia
        End If

        ' Each entry is a '#'-separated string: year, class, class id, enrolment id.
        Dim AnoTurmaAno = AlunoSvc.DaAnoTurmaAluno(data.PK_Aluno, data.MySession.AnoLectivo.Inteiro)

        Dim Ano = ""
        Dim Turma = ""
        Dim IdTurmaP = 0

        ' Years and classes are joined with " / " across entries; for example, "7#A#10#1" and
        ' "8#B#20#2" give years "7 / 8" and classes "A / B".
        For z As Integer = 0 To AnoTurmaAno.Count - 1
            Dim spl = Split(AnoTurmaAno(z), "#")

            If Trim(Ano) = "" Then
                Ano = spl(0)
            Else
                Ano &= " / " & spl(0)
            End If
            If Trim(Turma) = "" Then
                Turma = spl(1)
            Else
                Turma &= " / " & spl(1)
            End If

            ' Implicit string-to-integer conversion. After the loop, IdTurmaP holds the class id
            ' from the last entry, or 0 when the list is empty.
            IdTurmaP = spl(2)
            Dim PK_MatriculaP As Integer = spl(3)
        Next

        ' The enrolment is resolved from the student and the last class id, and drives all
        ' enrolment and guardian fields below.
        Dim IdMatriculaP = MCService.DaIDMatriculaAluno(data.PK_Aluno, IdTurmaP)

        Dim escalaoase = ""
        Dim PrimeiroIdioma = ""
        Dim SegundoIdioma = ""
        Dim Fk_Parentesco = ""
        Dim nome_EE = ""
        Dim Fk_Naturalidade = ""
        Dim Fk_Nacionalidade = ""
        Dim FormacaoEE = ""
        Dim Fk_Profissao = ""
        Dim EESituacao = ""
        Dim Contato = ""
        Dim email_EE = ""
        Dim morada_EE = ""
        Dim CodPostal_EE = ""
        Dim TemComputadorEstudar As String = "Não"
        Dim TemAcessoInternet As String = "Não"

        Dim objMatricula = New Matricula(IdMatriculaP)
        ' All enrolment-based fields, including the guardian, the languages and the "Sim" flags,
        ' are filled only when an enrolment id greater than zero was found.
        If IdMatriculaP > 0 Then
            ' The ASE bracket is copied only when the record exists and the column is not DBNull.
            If Not objMatricula.IsNew AndAlso CObj(objMatricula.EscalaoAse) IsNot DBNull.Value Then
                escalaoase = objMatricula.EscalaoAse
            End If

            ' Each flag becomes "Sim" only when it has a value and that value is True; null and
            ' False both leave "Não".
            If objMatricula.AlunoComNEEHasValue AndAlso objMatricula.AlunoComNEE Then RequerEducacaoEspecial = "Sim"
            If objMatricula.TemComputadorHasValue AndAlso objMatricula.TemComputador Then TemComputadorEstudar = "Sim"
            If objMatricula.TemInternetHasValue AndAlso objMatricula.TemInternet Then TemAcessoInternet = "Sim"

            If objMatricula.Fk_EncarregadoEducacaoHasValue Then
                ' The guardian's fields follow the same rule: each lookup runs only for an id
                ' greater than zero and only if the row exists.
                Dim EE = MCService.DaDadosEncarregadoEducacao(objMatricula.Fk_EncarregadoEducacao)

                Dim srcParentesco = New Parentesco_Misi(EE.Tipo)
                If Not srcParentesco.IsNew Then
                    Fk_Parentesco = srcParentesco.Parentesco
                End If
                nome_EE = EE.Nome

                If EE.Fk_Naturalidade > 0 Then
                    Dim ssNaturalidade = New Nacionalidade_Misi(EE.Fk_Naturalidade)
                    If Not ssNaturalidade.IsNew Then
                        Fk_Naturalidade = ssNaturalidade.Nacionalidade
                    End If
                End If
                If EE.Fk_Nacionalidade > 0 Then
                    Dim ssNacionalidade = New Nacionalidade_Misi(EE.Fk_Nacionalidade)
                    If Not ssNacionalidade.IsNew Then
                        Fk_Nacionalidade = ssNacionalidade.Nacionalidade
                    End If
                End If
                If EE.Fk_FormacaoProfissional > 0 Then
                    Dim ssFormacaoAcademica = New FormacaoAcademica_Misi(EE.Fk_FormacaoProfissional)
                    If Not ssFormacaoAcademica.IsNew Then
                        FormacaoEE = ssFormacaoAcademica.FormacaoAcademica
                    End If
                End If
                If EE.Fk_Profissao > 0 Then
                    Dim ssProfissao = New Profissao_Misi(EE.Fk_Profissao)
                    If Not ssProfissao.IsNew Then
                        Fk_Profissao = ssProfissao.Profissao
                    End If
                End If
                If EE.Fk_SituacaoEmprego > 0 Then
                    Dim ssSituacaoEmprego = New SituacaoEmprego_Misi(EE.Fk_SituacaoEmprego)
                    If Not ssSituacaoEmprego.IsNew Then
                        EESituacao = ssSituacaoEmprego.SituacaoEmp
                    End If
                End If

                ' Mobile and phone are joined with " / ", the same way as the parents' contacts.
                Contato = String.Join(" / ", EE.Telemovel, EE.Telefone)
                email_EE = EE.Email
                morada_EE = EE.Residencia
                CodPostal_EE = EE.CP4 & "-" & EE.CP3 & " " & EE.Localidade
            End If

            Dim L As List(Of String) = MCService.DaLinguasEstrangeirasAluno(IdMatriculaP)
            ' Only lists of exactly one or two languages are shown. With zero or more than two,
            ' both language fields stay empty.
            If L.Count = 1 Then
                PrimeiroIdioma = L(0)
            ElseIf L.Count = 2 Then
                PrimeiroIdioma = L(0)
                SegundoIdioma = L(1)
            End If
        End If

        ' Loads the student's stored image by student id and converts it for the photo field in
        ' the report formula.
        Dim imagemAluno = New DALIMAGENS.Imagem(DALIMAGENS.Imagem.Columns.Fk_Aluno, data.PK_Aluno).ImagemX
        Dim foto = imagemAluno.ToImage


        Dim ANTurmas As New List(Of Tuple(Of String, DateTime))
        ' Builds one line per enrolment of the school year. When the enrolment status date is
        ' valid, it adds " até dd/mm/yyyy" to the class name and keeps the date for sorting.
        For Each kvp In MCService.Get_MatriculaETurma(data.PK_Aluno, data.MySession.AnoLectivo.Inteiro)
            Dim itens = New Matricula(kvp.Key)
            Dim t = TurmaSvc.DaNomeTurmaParaImpressao(itens.Fk_Turma, itens.Pk_Matricula)
            If u.EData(itens.DataSituacaoDaMatricula) Then
                t &= $" até {itens.DataSituacaoDaMatricula.To_ddmmyyyy_ZeroPadded}"
            End If
            ANTurmas.Add(Tuple.Create(t, itens.DataSituacaoDaMatricula))
        Next

        ' Maps every collected value onto the report builder. The vaccine field is computed
        ' against today's date, so its text depends on when the report is printed.
        Dim constroi As New Relatorios.Alunos.EB021.Construtor With {
        .AnoLetivo = data.MySession.AnoLectivo.Texto,
        .ArquivoBI = arquivoIdentificacao,
        .Cedula = cedula,
        .CodigoPostal = CodigoPostal,
        .CodPostalEE = CodPostal_EE,
        .ContatoEE = Contato,
        .ContatoMae = tlm_tel_Mae,
        .ContatoPai = tlm_tel_Pai,
        .DataNascimento = iA.Nascimento,
        .EmailAluno = iA.Email,
        .EmailEE = email_EE,
        .EmissaoBI = oDataEmissao,
        .EscalaeSubsidio = escalaoase,
        .Escola = EscolaSvc.DaNomeEscolaPelaTurma(IdTurmaP),
        .FormacaoAcademicaEE = FormacaoEE,
        .FormacaoAcademicaMae = FormacaoAcademicaMae,
        .FormacaoAcademicaPai = FormacaoAcademicaPai,
        .IDRelatorio = NomeReduzidoRelatorio,
        .LEI = PrimeiroIdioma,
        .LEII = SegundoIdioma,
        .MoradaAluno = iA.Residencia,
        .MoradaEE = morada_EE,
        .Nacionalidade = NacionalidadeDeNascimento,
        .NacionalidadeEE = Fk_Nacionalidade,
        .NacionalidadeMae = Nacionalidade_NacionalidadeMae,
        .NacionalidadePai = Nacionalidade_NacionalidadePai,
        .Naturalidade = Nacionalidade,
        .NaturalidadeEE = Fk_Naturalidade,
        .NaturalidadeMae = Nacionalidade_NaturalidadeMae,
        .NaturalidadePai = Nacionalidade_NaturalidadePai,
        .NBeneficiario = nBeneficiario,
        .NecessidadesEducEspeciais = RequerEducacaoEspecial,
        .NFiscal = nFiscal,
        .NISS = u.TryGetValue(iA.SubsidioNumero, ""),
        .NomeAluno = iA.Nome,
        .NomeEE = nome_EE,
        .NomeMae = iA.Mae,
        .NomePai = iA.Pai,
        .NumBI = odia,
        .NumElemAgregadoFamiliar = Nelem,
        .NumProcesso = iA.NumeroProcesso,
        .ParentescoEE = Fk_Parentesco,
        .Passaporte = Passaporte,
        .ProfissaoEE = Fk_Profissao,
        .ProfissaoMae = ProfissaoMae,
        .ProfissaoPai = ProfissaoPai,
        .Sexo = sexo,
        .SituacaoEmpregoEE = EESituacao,
        .SituacaoEmpregoMae = SituacaoEmpregoMae,
        .SituacaoEmpregoPai = SituacaoEmpregoPai,
        .SSaude = ServicoSaude,
        .TelfAluno = iA.TELEFONE1,
        .TelmAluno = iA.Telemovel,
        .TemComputadorCasa = TemComputadorEstudar,
        .TemInternetCasa = TemAcessoInternet,
        .TipoDocIdent = oTipodocIdent,
        .ValidadeBI = OValidadeDocumentoAluno,
        .ValidadeVacina = GLOBAL_.AlunoService.GetStringDataProximaVacina(iA.Pk_IdentAluno, DateAndTime.Now.Date)
        }
        ' Class lines are ordered by enrolment status date, ascending, before they are given to
        ' the report.
        constroi.AnosTurmasNumOrdens = (From x In ANTurmas Order By x.Item2 Select x.Item1).ToList

        ' The report is built from the builder, and the photo is passed separately through the
        ' Formula object.
        Dim rpt = New Relatorios.Alunos.EB021.Relatorio(constroi)
        Dim fml = New Relatorios.Alunos.EB021.Formula With {.FotoAluno = foto}
        rpt.SetToReport(fml)

        Return rpt
    End Function


    ''' <summary>
    ''' Records in the RGPD log which categories of personal data this report exposed, for each
    ''' student/enrolment pair that was printed. Nothing is logged when the list is empty.
    ''' </summary>
    Protected Sub SaveRGPDLog(idAlunoIdMatricula As List(Of Tuple(Of Integer, Integer)))
        ' Constrói dicionario com todos os alunos e matrículas relevantes para este relatório
        Dim dicMatriculas As Dictionary(Of Integer, Matricula)
        Dim dicEE As Dictionary(Of Integer, EncarregadoEducacao)
        If HasItems(idAlunoIdMatricula) Then
            ' Enrolments are loaded once per distinct enrolment id, and guardians once per
            ' distinct guardian id, so repeated pairs don't cause repeated lookups.
            dicMatriculas = InovarServices.EnsinoBasico.UtilService.HashMatricula(Distinct(idAlunoIdMatricula, Function(x) x.Item2))
            dicEE = InovarServices.EnsinoBasico.UtilService.HashEncEdc(Distinct(dicMatriculas.Values, Function(x) x.Fk_EncarregadoEducacao))

            ' [Try] returns a new empty Matricula or EncarregadoEducacao when a key is missing, so
            ' a pair without a record still produces an entry. eeProprio is True when the
            ' guardian's Tipo is 9.
            Dim lstAlunosMatriculas As List(Of IdsAlunoMatricula) = (From ids In idAlunoIdMatricula
                                                                    Let fkEncEdu = [Try](dicMatriculas, ids.Item2, New Matricula).Fk_EncarregadoEducacao
                                                                    Let eeProprio = [Try](dicEE, fkEncEdu, New EncarregadoEducacao).Tipo = 9
                                                                    Select New IdsAlunoMatricula(ids.Item1, ids.Item2, fkEncEdu, eeProprio, AppItem.EntidadesEscolares_ControloAcessoAlunos)).ToList

            ' Fills the entity data for each IdsAlunoMatricula before the log is saved, using the
            ' boolean options given here.
            InovarServices.RGPD_Helper.GetEntidadesAlunos(lstAlunosMatriculas, True, False, True, True, True, True)

            ' Maps each RGPD entity type to the data categories shown in this report, as the
            ' labels recorded in the log.
            Dim dadosAcessos As New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
            dadosAcessos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.DadosCriticos) = {"Data de nascimento", "Doc. Ident", "NIF", "NISS", "Morada", "Contactos", "Foto do aluno"}.ToList()
            dadosAcessos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.DadosMobilidade) = {"Contactos"}.ToList()
            dadosAcessos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.EE) = {"Contactos"}.ToList()
            dadosAcessos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.DadosAgregados) = {"Morada", "Contactos"}.ToList()
            dadosAcessos(InovarServices.RGPD_Helper.TipoEntidadeRGPD.DadosAseNee) = {"ASE", "NEE"}.ToList()

            ' Writes the log using the IP, view name and user entity captured in the parameterless
            ' Print before the task started.
            InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(lstAlunosMatriculas, True, True, True, True, True, True, _ip, "LandaRia", _vista, _entUtilizador, dadosAcessos)
        End If
    End Sub


End Class
