' Builds the P056 data update request as one PDF, with one rendered report per student, for a
' single student or for every student of a class, and then downloads it or publishes it on the
' message bus. Print copies the school year, logos, school name and licence settings into fields
' and opens the JEscolherDadosP056 dialog. The dialog's PodeImprimir callback, ConfiguraImpressao,
' collects the student keys, writes RGPD logs and starts GeraMapa as an async task. GeraMapa
' renders each student through ImprimeMapa056 into _ListaPDF, and MostraResultado merges those
' streams into _pdf. GeraMapa and ImprimeMapa056 read none of the session, so they work only from
' the fields that Print and ConfiguraImpressao fill first.
Option Explicit On

Imports i9.Services.AtividadesExtra
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarDal
Imports InovarDal.DALMISI
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports MembershipRolesProfiles
Imports System.IO
Imports InovarServices
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Collections
Imports ENB = InovarServices.EnsinoBasico

Public Class P056
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Chooses how MostraResultado delivers the file: True downloads the merged file and False
    ''' publishes it on the bus. Print(send) sets it, and MostraResultado sets it back to True on
    ''' each of its exits.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the merged PDF of the last run that produced pages, and the PDF property returns it. A
    ''' run that fails or finds no data leaves it unchanged.
    ''' </summary>
    Private _pdf As Byte()

    Dim ServicoUtil As New UtilService

    Dim ServicoAluno As New AlunoService

    Dim ServicoMatricula As New MatriculaService
    Dim ServicoTurma As New TurmaService

    ''' <summary>
    ''' Copied from the session in Print. ImprimeMapa056 looks up the student's year and class in
    ''' this year first and then in the year before.
    ''' </summary>
    Dim _AnoLectivoInteiro As Integer = 0

    ''' <summary>
    ''' Logos table set as the data source of both subreports of every student's report.
    ''' </summary>
    Dim _LogotiposRelatoriosDataTable As New DataTable

    ''' <summary>
    ''' The school print name and the three licence settings are read from the application
    ''' configuration in Print and written into the report header and footer subreports.
    ''' </summary>
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False

    ''' <summary>
    ''' Observations text from the dialog, printed the same on every student's report in the run.
    ''' </summary>
    Dim _ObservacoesMapa As String = ""

    ''' <summary>
    ''' Student keys to render, in order. Print recreates the list on each run, and the class path
    ''' adds rows without removing duplicates.
    ''' </summary>
    Dim _ListaPKsAlunos As New List(Of Integer)
    ''' <summary>
    ''' One exported PDF stream per rendered student, in the same order as the keys, merged by
    ''' MostraResultado.
    ''' </summary>
    Dim _ListaPDF As New List(Of Stream)

    'Controlo de barra de progresso. É dentro deste ficheiro para mais fácil leitura e manutenção
    Dim _IP As String = ""
    ''' <summary>
    ''' GeraMapa stores the full exception text here. An empty value means the run succeeded, and
    ''' MostraResultado checks it before anything else.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Sets the button code, text and tooltip and wires the print action. The text comes from
    ''' EscolaService, using the menu name and P056 as both codes.
    ''' </summary>
    Sub New(ByVal nomeMenu As String)
        'Chama o construtor da Form ButtonReport
        MyBase.New()

        NomeOriginalBotao = "P056"

        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P056")

        ButtonToolTip = "Pedido de atualização de dados"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' IAmReportButton entry: send selects download (True) or bus publication (False), and then the
    ''' same flow as a click runs.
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
    ''' Declares that this report needs no ReportDataNeeded item. Each enum value is mapped to
    ''' False, so a value added to the enum later is also False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim neededDataResult As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each value As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                neededDataResult(value) = False
            Next
            Return neededDataResult
        End Get
    End Property

    ''' <summary>
    ''' The report is offered only for the professional teaching level.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As ENB.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New ENB.NivelEnsino() {ENB.NivelEnsino.PROFISSIONAL}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Returns at once for an E_INOVAR session user. Otherwise it takes a snapshot of the settings,
    ''' resets the lists and opens the dialog, and printing continues only if the dialog calls
    ''' ConfiguraImpressao.
    ''' </summary>
    Private Sub Print()
        'Escola Profissional

        If SessionHelper.GetFromSession().User.E_INOVAR = True Then
            Exit Sub
        End If

        With SessionHelper.GetFromSession.AnoLectivoProfissional
            _AnoLectivoInteiro = .AnoLectivoInteiro
        End With

        _LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable

        _EscolaNomeEscolaImpressao = ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao

        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios

        ' New lists on each run, so keys and streams from an earlier run are not printed again.
        _ListaPKsAlunos = New List(Of Integer)
        _ListaPDF = New List(Of Stream)

        ' The caller's address is stored in _IP here, and SaveRGPD writes it into every log this
        ' run builds.
        _IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        Dim Dados As New JEscolherDadosP056
        Dados.PopulateForm(False)
        ' ConfiguraImpressao's six-parameter signature has to match the PodeImprimir delegate for
        ' this assignment to compile.
        Dados.PodeImprimir = AddressOf ConfiguraImpressao
        Dados.ShowDialog()

    End Sub

    Private Sub ConfiguraImpressao(ByVal Todos As Boolean,
                                   ByVal Observacoes As String,
                                   ByVal MostraAutorizacaoSaida As Boolean,
                                   ByVal incluirConsentimentosEE As Boolean,
                                   ByVal incluirEnquadramentosEE As Boolean,
                                   ByVal legendaFolhaSeparada As Boolean)

        Cursor = Cursors.WaitCursor

        Dim IDAluno As Integer
        If Todos = True Then
            Dim IDTurma As Integer = SessionHelper.GetFromSession.Report.FK_Turma
            ' A class key of 0 means no class was chosen, so the wait cursor is cleared before the
            ' warning and nothing is logged or printed.
            If IDTurma = 0 Then
                Cursor = Cursors.Default
                MyMsg.W("Não selecionou a turma que pretende imprimir.", "Impressão")
                Exit Sub
            End If
            Dim LPKsAluno As List(Of DTOListaAlunosDirectorTurma)

            LPKsAluno = ServicoTurma.DaListaAlunosTurma(IDTurma)
            ' Logs only when the class has rows. Student keys are made distinct, and encarregado
            ' keys are looked up from the rows' matricula IDs.
            If LPKsAluno.Count > 0 Then
                Dim _LFKAlunos = (From x In LPKsAluno Select x.FK_Aluno).Distinct.ToList
                Dim _LFKEE = ServicoMatricula.GetPKEncarregadoEducacao((From x In LPKsAluno Select x.IDMatricula).ToList)
                SaveRGPD(_LFKAlunos, _LFKEE)
            End If

            ' Rows are added without Distinct, so a student listed in two rows gets two reports.
            ' An empty class adds nothing, and MostraResultado then shows the no-data warning.
            For Each itmAluno As DTOListaAlunosDirectorTurma In LPKsAluno
                _ListaPKsAlunos.Add(itmAluno.FK_Aluno)
            Next

        Else
            IDAluno = SessionHelper.GetFromSession.Report.FK_Aluno
            If IDAluno = 0 Then
                Cursor = Cursors.Default
                MyMsg.W("Não selecionou o aluno que pretende imprimir.", "Impressão")
                Exit Sub
            End If

            ' For one student, the encarregado key comes from the report's FK_Matricula in the
            ' session.
            Dim _LFKEE = ServicoMatricula.GetPKEncarregadoEducacao(New List(Of Integer) From {SessionHelper.GetFromSession.Report.FK_Matricula})
            SaveRGPD(New List(Of Integer) From {IDAluno}, _LFKEE)
            _ListaPKsAlunos.Add(IDAluno)
        End If
        _ObservacoesMapa = Observacoes

        Cursor = Cursors.Default

        ' GeraMapa is handed to StartAsyncTask as the work and MostraResultado as the result step.
        ' The values 300, the empty text and Nothing are passed as they stand.
        StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultado, 300, "", Nothing)

    End Sub

    ''' <summary>
    ''' Renders the keys in list order. An exception stops the loop, keeps the streams already added
    ''' and stores its text. The Finally calls SetAsyncTaskAsFinished on both success and failure.
    ''' </summary>
    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            For ctrMapa As Integer = 0 To _ListaPKsAlunos.Count - 1
                _ListaPDF.Add(ImprimeMapa056(_ListaPKsAlunos(ctrMapa)))
            Next
        Catch Ex As Exception
            _ErroBarraProgresso = Ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Any stored error is shown first, and nothing is merged even if some reports were rendered.
    ''' With no streams it warns instead. Otherwise it merges and delivers the file.
    ''' </summary>
    Private Sub MostraResultado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            _send = True
            Exit Sub
        End If

        If _ListaPDF.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            _send = True
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        ' All the streams are merged into one byte array, which is kept in _pdf so the PDF
        ' property can return it after delivery.
        _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
        ' When downloading, the file is sent as Pedido_Atualizacao_Dados.pdf. Otherwise an
        ' ImprimeRelatorio message with the session id, the bytes, the name and the extension is
        ' published on the bus.
        If _send Then SendFile(_pdf, "Pedido_Atualizacao_Dados.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pedido_Atualizacao_Dados", ".pdf", DownloadContentType.Pdf))

        Cursor = Cursors.Default
        _send = True
    End Sub

    ''' <summary>
    ''' Gathers one student's identification, address, parent and encarregado data from the student
    ''' record and the lookup tables, fills the P056 formula fields and returns the report exported
    ''' as a PDF stream. Text values start as empty strings, so a value that is not found prints
    ''' blank.
    ''' </summary>
    Private Function ImprimeMapa056(ByVal IDAluno As Integer) As Stream
        Dim stream As Stream = Nothing
        Dim Ciclo As Integer = 0
        Dim alna As New InovarProfissionalDAL.DALIDENT.IdentAluno(IDAluno)

        Dim Distrito As String = ""
        Dim Freguesia As String = ""
        Dim Concelho As String = ""
        ' Sexo starts as Feminino, and only a stored "M" changes it to Masculino.
        Dim Sexo As String = "Feminino"
        Dim NumDocIdent As String = ""

        Dim NumeroCartaoIdentificacao As String = ""
        Dim DataValidade As String = ""
        Dim CodigoControlo As String = ""

        'Identificação do Aluno:

        Dim Nacionalidade As String = ""
        Dim NaturalidadeAluno As String = ""
        Dim NumCedula As String = ""
        Dim NumPassaporte As String = ""
        Dim NifAluno As String = ""
        Dim NumeroBeneficiarioAdse As String = ""
        '_____________________

        'Identificação do encarregado de Educação.

        Dim ParentescoEE As String = ""
        Dim NomeEE As String = ""
        Dim NIF As String = ""
        Dim Telemovel_ECC As String = ""
        Dim EmailEE As String = ""
        Dim NacionalidadeEE As String = ""
        Dim NaturalidadeEE As String = ""
        Dim AreaProfEE As String = ""
        '_________________________________


        'Identificação do Pai:

        Dim NifPai As String = ""
        Dim TelefonePai As String = ""

        Dim NacionalidadePai As String = ""
        Dim NaturalidadePai As String = ""
        Dim AreaProfPai As String = ""

        'Identificação da Mãe:

        Dim NifMae As String = ""
        Dim TelefoneMae As String = ""
        Dim NacionalidadeMae As String = ""
        Dim NaturalidadeMae As String = ""
        Dim AreaProfMae As String = ""

        Dim CodigoPostal As String = ""
        Dim SistemaSaudeDescricao As String = ""
        Dim AdseSegSocial As String = "" 'campo segsocial como tipoabono
        Dim NumAdseSegSocial As String = "" 'campo numero do subsidio
        Dim CampoComputador As String = ""
        Dim CampoInternet As String = ""

        ' Each nationality or birthplace id is looked up in Nacionalidade_Misi only when it has a
        ' value, and the text is used only when the loaded record has IsNew False. Birthplaces
        ' also use the Nacionalidade_Misi text.
        If alna.Id_NaturalidadePaisHasValue Then
            Dim TBN As New DALMISI.Nacionalidade_Misi(alna.Id_NaturalidadePais)
            If TBN.IsNew = False Then
                NaturalidadeAluno = TBN.Nacionalidade
            End If
        End If

        If alna.Id_NacionalidadeHasValue Then
            Dim TBN As New DALMISI.Nacionalidade_Misi(alna.Id_Nacionalidade)
            If TBN.IsNew = False Then
                Nacionalidade = TBN.Nacionalidade
            End If
        End If

        If alna.Id_Nacionalidade_PaiHasValue Then
            Dim TBN As New DALMISI.Nacionalidade_Misi(alna.Id_Nacionalidade_Pai)
            If TBN.IsNew = False Then
                NacionalidadePai = TBN.Nacionalidade
            End If
        End If

        If alna.Id_Nacionalidade_MaeHasValue Then
            Dim TBN As New DALMISI.Nacionalidade_Misi(alna.Id_Nacionalidade_Mae)
            If TBN.IsNew = False Then
                NacionalidadeMae = TBN.Nacionalidade
            End If
        End If

        If alna.Id_Naturalidade_PaiHasValue Then
            Dim TBN As New DALMISI.Nacionalidade_Misi(alna.Id_Naturalidade_Pai)
            If TBN.IsNew = False Then
                NaturalidadePai = TBN.Nacionalidade
            End If
        End If

        If alna.Id_Naturalidade_MaeHasValue Then
            Dim TBN As New DALMISI.Nacionalidade_Misi(alna.Id_Naturalidade_Mae)
            If TBN.IsNew = False Then
                NaturalidadeMae = TBN.Nacionalidade
            End If
        End If

        ' The profession area is found in two steps: the socio code gives a Profissao_Misi row,
        ' and that row's Classe_Id gives the ClasseProfissaoMISI text. A miss at either step
        ' leaves the area blank.
        If alna.Codigo_Socio_PaiHasValue Then

            Dim TBP As New DALMISI.Profissao_Misi(alna.Codigo_Socio_Pai)

            If TBP.IsNew = False Then
                Dim ClasseProfissao As New DAL.ClasseProfissaoMISI(TBP.Classe_Id)
                If ClasseProfissao.IsNew = False Then
                    AreaProfPai = ClasseProfissao.Classe_Profissao
                End If
            End If
        End If

        If alna.Codigo_Socio_MaeHasValue Then
            Dim TBP As New DALMISI.Profissao_Misi(alna.Codigo_Socio_Mae)

            If TBP.IsNew = False Then
                Dim ClasseProfissao As New DAL.ClasseProfissaoMISI(TBP.Classe_Id)
                If ClasseProfissao.IsNew = False Then
                    AreaProfMae = ClasseProfissao.Classe_Profissao
                End If
            End If
        End If

        If alna.Sexo = "M" Then Sexo = "Masculino"

        If alna.ValidadeDocIdentHasValue Then
            DataValidade = alna.ValidadeDocIdent.ToShortDateString
        End If

        ' The NumBI field prints OutroDocIdent, and BIEmissao prints the document's validity date
        ' in short date format.
        CodigoControlo = alna.OutroDocIdent
        If alna.NFiscalHasValue Then NifAluno = alna.NFiscal
        ' Database nulls are tested with IsDBNull, so a null beneficiary number, phone or subsidy
        ' number leaves its field blank.
        If IsDBNull(alna.N_Benef) = False Then NumeroBeneficiarioAdse = alna.N_Benef
        If alna.Id_Servico_SocialHasValue Then
            Dim tbs As New DALMISI.SistemaSaude(alna.Id_Servico_Social)

            If tbs.IsNew = False Then
                SistemaSaudeDescricao = tbs.Nome
            End If
        End If
        If alna.NFiscalPAIHasValue Then NifPai = alna.NFiscalPAI
        If IsDBNull(alna.Telemovel_Pai) = False Then TelefonePai = alna.Telemovel_Pai
        If alna.NFiscalMAEHasValue Then NifMae = alna.NFiscalMAE
        If IsDBNull(alna.Telemovel_Mae) = False Then TelefoneMae = alna.Telemovel_Mae
        ' A subsidy entity description is looked up only for values above 1, so 0 and 1 leave
        ' SegSocialOuADSE blank.
        If alna.SubsidioEntidadeHasValue Then
            If alna.SubsidioEntidade > 1 Then
                Dim TA As New DALMISI.TipoAbonoFamilium(alna.SubsidioEntidade)
                AdseSegSocial = TA.Descricao
            End If
        End If
        If IsDBNull(alna.SubsidioNumero) = False Then NumAdseSegSocial = alna.SubsidioNumero

        Dim ListaXX() As String

        ' A null Id_Codigo_Postal is passed as 0. The service returns parts separated by '#', so a
        ' result "A#B#C" becomes "A-B C".
        ListaXX = Split(ServicoUtil.DaDadosCodigoPostal(Utils.VerificaCampoNuloVemDaBaseDados(alna.Id_Codigo_Postal, 0)), "#")
        CodigoPostal = ListaXX(0)
        CodigoPostal = CodigoPostal & "-" & ListaXX(1)
        CodigoPostal = CodigoPostal & " " & ListaXX(2)

        Dim IDFreguesia As Integer = 0
        If alna.Id_Freguesia_ResidenciaHasValue Then
            IDFreguesia = alna.Id_Freguesia_Residencia
        End If

        ' The parish code carries its parents as prefixes: for a code "123456" the municipality
        ' code is "1234" and the district code is "12".
        Dim CodFreguesia = ServicoUtil.DaCodFreguesia(Utils.VerificaCampoNuloVemDaBaseDados(IDFreguesia, 0))
        Dim CodConcelho As String = Mid(CodFreguesia, 1, 4)
        Dim CodDistrito As String = Mid(CodFreguesia, 1, 2)
        ' Each code is turned back into its own id through ServicoUtil and loaded. A record with
        ' IsNew True leaves that name blank.
        Dim Concelhos As New Concelhos_Misi(ServicoUtil.DaIDConcelho(CodConcelho))
        Dim TBF As New DALMISI.Freguesias_Misi(ServicoUtil.DaIDFreguesia(CodFreguesia))
        Dim Distritos As New Distritos_Misi(ServicoUtil.DaIDDistrito(CodDistrito))

        If Concelhos.IsNew = False Then
            Concelho = Concelhos.Concelho
        End If

        If TBF.IsNew = False Then
            Freguesia = TBF.Freguesia
        End If

        If Distritos.IsNew = False Then
            Distrito = Distritos.Distrito
        End If

        Dim Escolas As New List(Of String)

        ' Falls back to the previous school year when the current year returns no entries.
        Escolas = ServicoAluno.DaAnoTurmaAluno(IDAluno, _AnoLectivoInteiro)
        If Escolas.Count = 0 Then
            Escolas = ServicoAluno.DaAnoTurmaAluno(IDAluno, _AnoLectivoInteiro - 1)
        End If

        Dim _Ano As String = ""
        Dim _Turma As String = ""
        Dim IDMatricula As Integer = 0

        ' Entries split on '#' into year, class and matricula id. For entries "10#A#55" and
        ' "11#B#60", _Ano becomes "10 / 11", _Turma becomes "A / B" and IDMatricula becomes 60,
        ' because the last entry wins.
        For ctr As Integer = 0 To Escolas.Count - 1
            Dim ListaCampos() As String = Split(Escolas(ctr), "#")

            If Trim(_Ano) = "" Then
                _Ano = ListaCampos(0)
            Else
                _Ano = _Ano & " / " & ListaCampos(0)
            End If

            If Trim(_Turma) = "" Then
                _Turma = ListaCampos(1)
            Else
                _Turma = _Turma & " / " & ListaCampos(1)
            End If

            IDMatricula = CInt(ListaCampos(2))
        Next

        ' Ciclo gets the key used below to load the Matricula. A value of 0 skips the whole
        ' matricula and encarregado block, which leaves those fields blank and ie and
        ' IDEncEducacao at 0.
        Ciclo = ServicoMatricula.DaIDMatriculaAluno(IDAluno, IDMatricula, "")

        Dim IDEncEducacao As Integer = 0
        ' id and im hold the father's and mother's employment situation, IdDadosEE holds the
        ' father's level code and IDNivelMae the mother's. These four values choose the fields
        ' marked with 'x' after the text fields are set.
        Dim id As Integer = alna.Id_SituacaoEmp_Pai
        Dim im As Integer = alna.Id_SituacaoEmp_Mae
        Dim ie As Integer = 0
        Dim IdDadosEE = alna.Codigo_Nivel_Pai
        Dim IDNivelMae As Integer = alna.Codigo_Nivel_Mae
        If alna.Id_TipoDocIdentHasValue Then
            NumDocIdent = ServicoUtil.DaTipoIdentificacao(alna.Id_TipoDocIdent, False)
        End If

        If Ciclo <> 0 Then
            Dim Matriculas As New Matricula(Ciclo)
            Dim NumeroAgregadoFamiliar As String
            Dim DadosEE As List(Of String)

            If Matriculas.IsNew = False Then
                If IsDBNull(Matriculas.EscalaoAse) = False Then NumeroAgregadoFamiliar = Matriculas.EscalaoAse
            End If
            If Matriculas.EncarregadoEducacaoHasValue Then
                DadosEE = ServicoMatricula.DaDadosEncarregadoEducacao(Matriculas.EncarregadoEducacao)

                Dim DALEE As New DAL.EncarregadoEducacao(Matriculas.EncarregadoEducacao)

                ' ie takes the encarregado's vocational training key and goes through DaCampoHab.
                ' IDEncEducacao takes the employment situation key and goes through DaCampoProf.
                ie = DALEE.Fk_FormacaoProfissional
                IDEncEducacao = DALEE.Fk_SituacaoEmprego

                ' DadosEE is read by position: 0 kinship id, 1 name, 8 phone, 10 email, 11 NIF, 12
                ' nationality id, 13 birthplace id and 18 profession id. An empty list leaves
                ' every encarregado text blank.
                If DadosEE.Count = 0 Then

                Else
                    Dim TBPa As New Parentesco_Misi(CInt(DadosEE(0)))
                    If TBPa.IsNew = False Then
                        ParentescoEE = TBPa.Parentesco
                    End If

                    NomeEE = DadosEE(1)


                    Telemovel_ECC = DadosEE(8)
                    NIF = DadosEE(11)
                    EmailEE = DadosEE(10)

                    ' A zero id in the encarregado data skips the lookup and leaves the field
                    ' blank.
                    If CInt(DadosEE(13)) <> 0 Then
                        Dim TBN As New DALMISI.Nacionalidade_Misi(CInt(DadosEE(13)))
                        If TBN.IsNew = False Then
                            NaturalidadeEE = TBN.Nacionalidade
                        End If
                    End If

                    If CInt(DadosEE(12)) <> 0 Then
                        Dim TBN As New DALMISI.Nacionalidade_Misi(CInt(DadosEE(12)))
                        If TBN.IsNew = False Then
                            NacionalidadeEE = TBN.Nacionalidade
                        End If
                    End If
                    If CInt(DadosEE(18)) <> 0 Then
                        Dim ps As New DALMISI.Profissao_Misi(CInt(DadosEE(18)))
                        If ps.IsNew = False Then
                            Dim ClasseProfissao As New DAL.ClasseProfissaoMISI(ps.Classe_Id)
                            If ClasseProfissao.IsNew = False Then
                                AreaProfEE = ClasseProfissao.Classe_Profissao
                            End If
                        End If
                    End If
                End If

            End If

            ' The computer and internet fields print Sim or Não only when the matricula holds a
            ' value; otherwise they stay blank.
            If Matriculas.TemComputadorHasValue = True Then
                If Matriculas.TemComputador = True Then
                    CampoComputador = "Sim"
                Else
                    CampoComputador = "Não"
                End If
            End If

            If Matriculas.TemInternetHasValue = True Then
                If Matriculas.TemInternet = True Then
                    CampoInternet = "Sim"
                Else
                    CampoInternet = "Não"
                End If

            End If

        End If

        ' Using disposes the report document after the export. Each text value is wrapped in
        ' single quotes so the formula reads it as a string literal, and several values go through
        ' UtilsProfissional.FazTexto first.
        Using rptdoc As New P056_Pedido_Actualizacao_Dados()
            With rptdoc
                ' Subreport 0 is the header, which shows the logos and school name. Subreport 1 is
                ' the footer, which shows the logos, the module name and the licence data.
                .Subreports.Item(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                .Subreports.Item(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                .Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                .DataDefinition.FormulaFields.Item("NomeAluno").Text = "'" & UtilsProfissional.FazTexto(alna.Nome) & "'"
                .DataDefinition.FormulaFields.Item("Numero").Text = "'" & alna.NumeroProcesso & "'"

                .DataDefinition.FormulaFields.Item("Sexo").Text = "'" & Sexo & "'"
                .DataDefinition.FormulaFields.Item("DataNascimento").Text = "'" & alna.Nascimento & "'"
                .DataDefinition.FormulaFields.Item("TipoDocIdent").Text = "'" & NumDocIdent & "'"
                .DataDefinition.FormulaFields.Item("NumBI").Text = "'" & CodigoControlo & "'"
                .DataDefinition.FormulaFields.Item("BIEmissao").Text = "'" & DataValidade & "'"
                .DataDefinition.FormulaFields.Item("BIArquivoIdentificacao").Text = "'" & NumeroCartaoIdentificacao & "'"

                .DataDefinition.FormulaFields.Item("NaturalidadeAluno").Text = "'" & UtilsProfissional.FazTexto(NaturalidadeAluno) & "'"
                .DataDefinition.FormulaFields.Item("NacionalidadeAluno").Text = "'" & UtilsProfissional.FazTexto(Nacionalidade) & "'"
                .DataDefinition.FormulaFields.Item("NumCedula").Text = "'" & UtilsProfissional.FazTexto(NumCedula) & "'"
                .DataDefinition.FormulaFields.Item("NumPassaporte").Text = "'" & UtilsProfissional.FazTexto(NumPassaporte) & "'"

                .DataDefinition.FormulaFields.Item("Nif_Aluno").Text = "'" & NifAluno & "'"

                .DataDefinition.FormulaFields.Item("ResidenciaAluno").Text = "'" & UtilsProfissional.FazTexto(alna.Residencia) & "'"
                .DataDefinition.FormulaFields.Item("CodigoPostalAluno").Text = "'" & UtilsProfissional.FazTexto(CodigoPostal) & "'"
                .DataDefinition.FormulaFields.Item("DistritoAluno").Text = "'" & UtilsProfissional.FazTexto(Distrito) & "'"
                .DataDefinition.FormulaFields.Item("ConcelhoAluno").Text = "'" & UtilsProfissional.FazTexto(Concelho) & "'"
                .DataDefinition.FormulaFields.Item("FreguesiaAluno").Text = "'" & UtilsProfissional.FazTexto(Freguesia) & "'"
                .DataDefinition.FormulaFields.Item("TelefoneAluno").Text = "'" & alna.TELEFONE1 & "'"
                .DataDefinition.FormulaFields.Item("TelemovelAluno").Text = "'" & alna.Telemovel & "'"
                .DataDefinition.FormulaFields.Item("EmailAluno").Text = "'" & UtilsProfissional.FazTexto(alna.Email) & "'"

                .DataDefinition.FormulaFields.Item("TemPC").Text = "'" & CampoComputador & "'"
                .DataDefinition.FormulaFields.Item("TemNet").Text = "'" & CampoInternet & "'"

                .DataDefinition.FormulaFields.Item("NumBeneficiario").Text = "'" & NumeroBeneficiarioAdse & "'"
                .DataDefinition.FormulaFields.Item("SistemaSaude").Text = "'" & SistemaSaudeDescricao & "'"

                .DataDefinition.FormulaFields.Item("SegSocialOuADSE").Text = "'" & AdseSegSocial & "'"
                .DataDefinition.FormulaFields.Item("NumSegSocialOuADSE").Text = "'" & NumAdseSegSocial & "'"

                'TEM DE FICAR

                .DataDefinition.FormulaFields.Item("NomePai").Text = "'" & UtilsProfissional.FazTexto(alna.Pai) & "'"
                .DataDefinition.FormulaFields.Item("Nif_Pai").Text = "'" & NifPai & "'"
                .DataDefinition.FormulaFields.Item("TelefonePai").Text = "'" & TelefonePai & "'"
                .DataDefinition.FormulaFields.Item("NacionalidadePai").Text = "'" & NacionalidadePai & "'"
                .DataDefinition.FormulaFields.Item("NaturalidadePai").Text = "'" & NaturalidadePai & "'"

                .DataDefinition.FormulaFields.Item("AreaProfPai").Text = "'" & AreaProfPai & "'"
                .DataDefinition.FormulaFields.Item("EmailPai").Text = "'" & UtilsProfissional.FazTexto(alna.Email_Pai) & "'"

                .DataDefinition.FormulaFields.Item("NomeMae").Text = "'" & UtilsProfissional.FazTexto(alna.Mae) & "'"
                .DataDefinition.FormulaFields.Item("Nif_Mae").Text = "'" & NifMae & "'"
                .DataDefinition.FormulaFields.Item("TelefoneMae").Text = "'" & TelefoneMae & "'"
                .DataDefinition.FormulaFields.Item("NacionalidadeMae").Text = "'" & NacionalidadeMae & "'"
                .DataDefinition.FormulaFields.Item("Naturalidade").Text = "'" & NaturalidadeMae & "'"
                .DataDefinition.FormulaFields.Item("AreaProfMae").Text = "'" & AreaProfMae & "'"
                .DataDefinition.FormulaFields.Item("EmailMae").Text = "'" & UtilsProfissional.FazTexto(alna.Email_Mae) & "'"

                'TEM DE FICAR
                .DataDefinition.FormulaFields.Item("GrauParentescoEE").Text = "'" & ParentescoEE & "'"
                .DataDefinition.FormulaFields.Item("NomeEE").Text = "'" & UtilsProfissional.FazTexto(NomeEE) & "'"
                .DataDefinition.FormulaFields.Item("Nif_EE").Text = "'" & NIF & "'"
                .DataDefinition.FormulaFields.Item("TelefoneEE").Text = "'" & Telemovel_ECC & "'"
                .DataDefinition.FormulaFields.Item("NacionalidadeEE").Text = "'" & NacionalidadeEE & "'"
                .DataDefinition.FormulaFields.Item("NaturalidadeEE").Text = "'" & NaturalidadeEE & "'"
                .DataDefinition.FormulaFields.Item("AreaProfEE").Text = "'" & AreaProfEE & "'"
                .DataDefinition.FormulaFields.Item("EmailEE").Text = "'" & UtilsProfissional.FazTexto(EmailEE) & "'"

                .DataDefinition.FormulaFields.Item("Observacoes").Text = "'" & UtilsProfissional.FazTexto(_ObservacoesMapa) & "'"

                .Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. " & "P056'"
                .Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                .Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
                ' MostraLicenciamento is set without quotes, so the Boolean's text form becomes
                ' the formula value rather than a string.
                .Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

            End With

            ' Builds the names of the fields to mark: one employment field and one education field
            ' for each of Pai, Mae and EE. For example, id 4 gives DesempregadoPai.
            Dim ListaCamposRelatorio As New List(Of String)

            With rptdoc
                ListaCamposRelatorio.Add(DaCampoProf(id, "Pai"))
                ListaCamposRelatorio.Add(DaCampoProf(im, "Mae"))
                ListaCamposRelatorio.Add(DaCampoProf(IDEncEducacao, "EE"))

                ListaCamposRelatorio.Add(DaCampoHab(IdDadosEE, "Pai"))
                ListaCamposRelatorio.Add(DaCampoHab(IDNivelMae, "Mae"))
                ListaCamposRelatorio.Add(DaCampoHab(ie, "EE"))

                ' Blank names are filtered out before the FormulaFields lookup, and each remaining
                ' field gets the literal 'x' as its mark.
                ListaCamposRelatorio.Where(Function(x) x <> "").ToList().ForEach(Sub(x)
                                                                                     .DataDefinition.FormulaFields.Item(x).Text = "'x'"
                                                                                 End Sub)
            End With

            ' The stream is exported while the report is still open inside Using, and GeraMapa
            ' collects it for merging.
            stream = rptdoc.ExportToStream(ExportFormatType.PortableDocFormat)
        End Using

        Return stream
    End Function

    ''' <summary>
    ''' Maps an employment situation key to the formula field name for one actor by adding ator to a
    ''' fixed prefix. Keys 8 and 9 and the second argument to Try all name OutraProf, so
    ''' DaCampoProf(8, "EE") gives OutraProfEE.
    ''' </summary>
    Private Function DaCampoProf(ByVal idSituacaoEmprego As Integer, ByVal ator As String) As String

        Dim RetVal As String = New Dictionary(Of Integer, String) From {
            {1, "TrabContaOutrem" + ator},
            {2, "TrabContaOutremIso" + ator},
            {3, "TrabContaOutremEmpregador" + ator},
            {4, "Desempregado" + ator},
            {5, "Estudante" + ator},
            {6, "Domestico" + ator},
            {7, "Reformado" + ator},
            {8, "OutraProf" + ator},
            {9, "OutraProf" + ator}
        }.Try(idSituacaoEmprego, "OutraProf" + ator)

        Return RetVal
    End Function


    ''' <summary>
    ''' Uses the same scheme for level keys even though the parameter is named idSituacaoEmprego.
    ''' The map has no keys 4 or 11, keys 12 and 13 and Try's second argument name OutraHab, and
    ''' DaCampoHab(5, "Mae") gives SecMae.
    ''' </summary>
    Private Function DaCampoHab(ByVal idSituacaoEmprego As Integer, ByVal ator As String) As String

        Dim RetVal As String = New Dictionary(Of Integer, String) From {
            {0, "SemHab" + ator},
            {1, "1Ciclo" + ator},
            {2, "2Ciclo" + ator},
            {3, "3Ciclo" + ator},
            {5, "Sec" + ator},
            {6, "PosGrad" + ator},
            {7, "Bachar" + ator},
            {8, "Licen" + ator},
            {9, "Mest" + ator},
            {10, "Doutu" + ator},
            {12, "OutraHab" + ator},
            {13, "OutraHab" + ator}
        }.Try(idSituacaoEmprego, "OutraHab" + ator)

        Return RetVal
    End Function

#Region "RGPD"

    ''' <summary>
    ''' Writes RGPD logs of the data this report exposes. One log covers the students' entities with
    ''' the student and parent labels, and a second covers the encarregado entities with the EE
    ''' labels. Each log carries the caller IP, the report name and the session user's entity.
    ''' </summary>
    Private Sub SaveRGPD(ByVal LFKAlunos As List(Of Integer), ByVal LFKEE As List(Of Integer))

        ' With no students it writes no log at all, not even the encarregado log.
        If LFKAlunos.Count = 0 Then Exit Sub

        ' Labels stored in the log as given, one for each student or parent item printed on the
        ' report.
        Dim CamposAlterados As List(Of String) = (New String() {"Sexo",
                                                                "Data Nascimento",
                                                                "Doc. Identificação",
                                                                "NIF",
                                                                "Naturalidade",
                                                                "Nacionalidade",
                                                                "Morada",
                                                                "Código Postal",
                                                                "Distrito",
                                                                "Concelho",
                                                                "Freguesia",
                                                                "Telefone",
                                                                "Telemóvel",
                                                                "Email",
                                                                "NISS",
                                                                "Nº Sistema Saúde",
                                                                "Telefone Pai",
                                                                "Email Pai",
                                                                "NIF Pai",
                                                                "Nacionalidade Pai",
                                                                "Naturalidade Pai",
                                                                "Área Profissional Pai",
                                                                "Telefone Mãe",
                                                                "Email Mãe",
                                                                "NIF Mãe",
                                                                "Nacionalidade Mãe",
                                                                "Naturalidade Mãe",
                                                                "Área Profissional Mãe"}).ToList

        Dim RGPDLogs_EE As New List(Of RGPD.RGPD_LOG_Entidade)
        RGPDLogs_EE = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)

        Dim logs__ As New List(Of RGPD.RGPD_Log)

        ' The report name in the log is the short name, a hyphen and then the long name, which is
        ' the button tooltip.
        Dim relatorio__Nome = NomeReduzidoRelatorio + "-" + NomeExtensoRelatorio

        logs__.Add(RGPD_Helper.BuildLog(_IP,
                             relatorio__Nome,
                             RGPDLogs_EE,
                             CamposAlterados,
                             RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If logs__.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(logs__)
        End If

        ' The encarregado log is written only when at least one encarregado key was found. It
        ' reuses the same IP, report name and user, with its own labels and entities.
        If LFKEE.Count <> 0 Then
            CamposAlterados = (New String() {"Telefone EE",
                                             "Email EE",
                                             "NIF EE",
                                             "Nacionalidade EE",
                                             "Naturalidade EE",
                                             "Área Profissional EE"}).ToList

            RGPDLogs_EE = InovarServices.RGPD_Helper.GetEntidadesEncEduProfissional(LFKEE)
            logs__ = New List(Of RGPD.RGPD_Log)
            logs__.Add(RGPD_Helper.BuildLog(_IP,
                             relatorio__Nome,
                             RGPDLogs_EE,
                             CamposAlterados,
                             RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

            If logs__.Any Then
                InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(logs__)
            End If
        End If

    End Sub

#End Region

End Class
