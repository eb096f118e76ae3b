' Two report buttons for the vocational level. P108 builds the enrolment-renewal form. Print reads
' school and session settings and opens a dialog, and the dialog calls back ConfiguraImpressao,
' which fills _ListaPKsAlunos. StartAsyncTask then runs GeraMapa, which logs RGPD access and adds
' one report page per student through ImprimeMapa108, and MostraResultado publishes those pages as
' one PDF. The fields set before the task starts are the only input GeraMapa reads. P109 works
' synchronously: its dialog callback loads the active recovery period's exam schedule and exports
' a Crystal report straight to a PDF download.
Imports Relatorios.Profissional
Imports System.Web
Imports System.Web.UI
Imports InovarMais.Core.Extensions
Imports InovarDestaques.EnsinoBasico
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Web.Extensions.Windows
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports RestSharp
Imports Telerik.Reporting
Imports Relatorios.Profissional.SubLegenda
Imports Relatorios.Profissional.SubConsentimentos
Imports System.Linq
Imports Reporting
Imports InovarMais.Core.Services
Imports InovarMais.Core.Web.Extensions
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports MembershipRolesProfiles

''' <summary>
''' Renewal-of-enrolment report button. It keeps per-run state in fields because the dialog
''' callback, the background task and the completion callback are separate calls.
''' </summary>
Public Class P108
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName. Print(send) overwrites it, while a button click keeps the
    ''' default True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until MostraResultado publishes successfully; the PDF property exposes it.
    ''' </summary>
    Private _pdf As Byte()

    Private ServicoUtil As DAL.UtilService = New DAL.UtilService()
    Private ServicoAluno As DAL.AlunoService = New DAL.AlunoService()
    Private ServicoMatricula As DAL.MatriculaService = New DAL.MatriculaService()
    Private ServicoTurma As DAL.TurmaService = New DAL.TurmaService()
    Private sCurso As DAL.CursoService = New DAL.CursoService()

    Private _AnoLectivoInteiro As Integer = 0
    Private _LogotiposRelatoriosDataTable As DataTable = New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""

    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False

    Private _NomeCurso As String = ""
    Private _AnoInicioFim As String = ""

    Private _Observacoes As String = ""
    Private _MostraOpcoesSaida As Boolean = True

    Private _IncluirConsentimentosEE As Boolean
    Private _IncluirEnquadramentosEE As Boolean
    Private _LegendaFolhaSeparada As Boolean = True

    Private _IP As String = ""
    Private _NifEscola As String = ""
    ''' <summary>
    ''' Maps each student key to the enrolment id chosen in ConfiguraImpressao. The keys drive page
    ''' generation and the values drive the guardian lookup for RGPD logging.
    ''' </summary>
    Private _ListaPKsAlunos As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

    Public Sub New(ByVal nomeMenu As String)

        NomeOriginalBotao = "P108"
        ' The visible button text comes from the school service using the menu name, while the
        ' tooltip is fixed and doubles as the long report name.
        ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P108")
        ButtonToolTip = "Renovação de matrícula"

        ' A button click runs the parameterless Print with _send still at its default.
        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is set to False, so the caller is told this report
            ' needs none of the shared data.
            Dim Result = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                Result(e) = False
            Next
            Return Result

        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The report is offered only for the vocational teaching level.
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    ''' <summary>
    ''' Entry point for callers outside the button: stores the send flag, then follows the same
    ''' dialog flow as a click.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print

        _send = send

        Print()

    End Sub

    Private Sub Print()

        ' Users with E_GALMELIO set never get the dialog, so nothing is printed for them.
        If (SessionHelper.GetFromSession().User.E_INOVAR) Then

            Return

        End If
        ' Values cached here are read later by ImprimeMapa108 on the background task, so they must
        ' be set before the dialog can trigger printing.
        Dim AnoLectivoProfissional = SessionHelper.GetFromSession().AnoLectivoProfissional
        _AnoLectivoInteiro = AnoLectivoProfissional.AnoLectivoInteiro
        _LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = ApplicationHelper.GetFromApplication().Escola_Profissional.NomeImpressao

        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.MostraLicencaNosRelatorios

        ' Resetting the student map and observations stops a previous run's students or text from
        ' leaking into this one.
        _ListaPKsAlunos = New Dictionary(Of Integer, Integer)
        _Observacoes = ""


        ' The caller IP is kept for the RGPD log entries written in SaveRGPD.
        _IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        _NifEscola = appHelper.Escola.NIF

        Dim client = New JEscolherDadosP056()
        client.PopulateForm(True)
        ' ConfiguraImpressao runs only when the dialog confirms printing; closing the dialog
        ' otherwise leaves the state unused.
        client.PodeImprimir = AddressOf ConfiguraImpressao
        client.ShowDialog()

    End Sub

    Private Sub ConfiguraImpressao(ByVal Todos As Boolean, ByVal Observacoes As String, ByVal MostraAutorizacaoSaida As Boolean,
                                 ByVal incluirConsentimentosEE As Boolean, ByVal incluirEnquadramentosEE As Boolean, legendaFolhaSeparada As Boolean)

        ' Each early return below restores the default cursor before warning, so the wait cursor
        ' never sticks.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        _Observacoes = Observacoes
        _MostraOpcoesSaida = MostraAutorizacaoSaida
        _IncluirConsentimentosEE = incluirConsentimentosEE
        _IncluirEnquadramentosEE = incluirEnquadramentosEE
        _LegendaFolhaSeparada = legendaFolhaSeparada

        If (Todos) Then
            Dim TurmaActiva As Int32 = SessionHelper.GetFromSession().Report.FK_Turma
            If (TurmaActiva = 0) Then
                Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
                MyMsg.W("Não selecionou a turma que pretende imprimir.", "Impressão")
                Return
            End If

            For Each aluno As InovarProfissionalDAL.DALDTOs.DTOListaAlunosDirectorTurma In ServicoTurma.DaListaAlunosTurma(TurmaActiva)
                ' A student listed twice in the class keeps the first enrolment id, because
                ' Dictionary.Add would throw on a duplicate key.
                If Not _ListaPKsAlunos.ContainsKey(aluno.FK_Aluno) Then
                    _ListaPKsAlunos.Add(aluno.FK_Aluno, aluno.IDMatricula)
                End If
            Next
        Else
            Dim AlunoActivo As Int32 = SessionHelper.GetFromSession().Report.FK_Aluno
            If (AlunoActivo = 0) Then
                Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
                MyMsg.W("Não selecionou o aluno que pretende imprimir.", "Impressão")
                Return
            End If
            ' The map was emptied in Print, so this single Add cannot hit a duplicate key.
            _ListaPKsAlunos.Add(AlunoActivo, SessionHelper.GetFromSession.Report.FK_Matricula)
        End If

        ' Course name and start/end years come from the session's class even in single-student
        ' mode and are shared by every page.
        _NomeCurso = sCurso.DaNomeCursoPelaTurma(SessionHelper.GetFromSession.Report.FK_Turma)
        _AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(SessionHelper.GetFromSession.Report.FK_Turma)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
        ' GeraMapa runs as the background work and MostraResultado runs once it signals
        ' completion.
        StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultado, 300, "", Nothing)

    End Sub

    ''' <summary>
    ''' Carries an exception text from the background task to MostraResultado; blank means success.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Private Sub GeraMapa()

        ' Cleared first so an error from an earlier run does not block this run's output.
        _ErroBarraProgresso = ""

        Try

            Dim LFKAlunos As List(Of Int32)
            Dim LFKEE As List(Of Int32)

            If _ListaPKsAlunos.Count > 0 Then

                LFKAlunos = _ListaPKsAlunos.Keys.ToList()
                ' Guardian keys are looked up from the enrolment ids stored as dictionary values,
                ' not from the student keys.
                LFKEE = ServicoMatricula.GetPKEncarregadoEducacao(_ListaPKsAlunos.Values.ToList())

                SaveRGPD(LFKAlunos, LFKEE) 'Regista a impressão do relatório apenas, o consentimento na Matrícula de Renovação será igualmente registado.

            End If

            ' Each student adds one page; an exception on any student ends the loop and discards
            ' the run through _ErroBarraProgresso.
            For Each key As Integer In _ListaPKsAlunos.Keys

                ImprimeMapa108(key)

            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString()
        Finally
            ' In Finally, so completion is signalled even after an exception and the result
            ' callback can report it.
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    Private Sub MostraResultado()
        ' A non-blank error is shown and nothing is published, so _pdf keeps its previous value.
        If (Trim(_ErroBarraProgresso) <> "") Then
            MyMsg.Print(_ErroBarraProgresso)
            Return
        End If

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' All pages added by ImprimeMapa108 are published together under the file name
        ' Renovacao_Matricula.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, "", "Renovacao_Matricula", False)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Loads one student's personal, address, class and guardian data, fills the P108 formula
    ''' object and appends the result as a page.
    ''' </summary>
    Private Sub ImprimeMapa108(ByVal IDAluno As Int32)

#Region "Aluno"

        Dim alunoActivo As InovarProfissionalDAL.DALIDENT.IdentAluno = New InovarProfissionalDAL.DALIDENT.IdentAluno(IDAluno)

        Dim IDMatricula As Int32 = 0
        Dim TelefoneEE As String = ""

        Dim NumSigo As String = ""
        ' NumSigo may come back as DBNull; in that case it stays an empty string.
        If (alunoActivo.NumSigo IsNot DBNull.Value) Then
            NumSigo = alunoActivo.NumSigo
        End If

        If alunoActivo.Id_NaturalidadePaisHasValue Then
            Dim nacionalidadePais As InovarDal.DALMISI.Nacionalidade_Misi = New InovarDal.DALMISI.Nacionalidade_Misi(alunoActivo.Id_NaturalidadePais)

            Dim NomeNacionalidadePais As String = ""

            If Not nacionalidadePais.IsNew Then
                NomeNacionalidadePais = nacionalidadePais.Nacionalidade
            End If
        End If

        If alunoActivo.Id_NacionalidadeHasValue Then
            Dim nacionalidade As InovarDal.DALMISI.Nacionalidade_Misi = New InovarDal.DALMISI.Nacionalidade_Misi(alunoActivo.Id_Nacionalidade)

            Dim NomeNacionalidade As String = ""

            If Not nacionalidade.IsNew Then
                NomeNacionalidade = nacionalidade.Nacionalidade
            End If
        End If

        ' A missing postal code id becomes 0 before the lookup.
        Dim CodPostalAluno As String = ServicoUtil.DaDadosCodigoPostal(CInt(Utils.VerificaCampoNuloVemDaBaseDados(alunoActivo.Id_Codigo_Postal, "0")))

        Dim ExplodeCPAluno() As String
        ExplodeCPAluno = Split(CodPostalAluno, "#")

        ' The service returns parts separated by "#", and the first three are joined as "A-B C".
        ' For example "1000#001#Localidade" becomes "1000-001 Localidade".
        Dim CPAluno As String = ExplodeCPAluno(0) & "-" & ExplodeCPAluno(1) & " " & ExplodeCPAluno(2)

        Dim FKFreguesia As Integer = 0
        If (alunoActivo.Id_Freguesia_ResidenciaHasValue) Then
            FKFreguesia = alunoActivo.Id_Freguesia_Residencia
        End If

        ' FKFreguesia stays 0 when the student has no parish of residence.
        Dim CodFreguesia = ServicoUtil.DaCodFreguesia(CLng(Utils.VerificaCampoNuloVemDaBaseDados(FKFreguesia, 0)))

        ' Municipality and district codes are prefixes of the parish code. For parish code
        ' "030201", the municipality code is "0302" and the district code is "03".
        Dim CodConcelho = Mid(CodFreguesia, 1, 4)
        Dim CodDistrito = Mid(CodFreguesia, 1, 2)
        Dim concelho As InovarDal.DALMISI.Concelhos_Misi = New InovarDal.DALMISI.Concelhos_Misi(ServicoUtil.DaIDConcelho(CodConcelho))
        Dim Freguesia As InovarDal.DALMISI.Freguesias_Misi = New InovarDal.DALMISI.Freguesias_Misi(ServicoUtil.DaIDFreguesia(CodFreguesia))
        Dim distrito As InovarDal.DALMISI.Distritos_Misi = New InovarDal.DALMISI.Distritos_Misi(ServicoUtil.DaIDDistrito(CodDistrito))

        Dim NomeConcelho As String = ""
        Dim NomeFreguesia As String = ""
        Dim NomeDistrito As String = ""

        ' A lookup object that IsNew was not found, so its name stays blank instead of failing.
        If Not concelho.IsNew Then
            NomeConcelho = concelho.Concelho
        End If
        If Not Freguesia.IsNew Then
            NomeFreguesia = Freguesia.Freguesia
        End If
        If Not distrito.IsNew Then
            NomeDistrito = distrito.Distrito
        End If

        Dim listaTurma As List(Of String) = New List(Of String)
        ' If the student has no class in the current school year, the previous year's classes are
        ' used instead.
        listaTurma = ServicoAluno.DaAnoTurmaAluno(IDAluno, _AnoLectivoInteiro)
        If listaTurma.Count = 0 Then
            listaTurma = ServicoAluno.DaAnoTurmaAluno(IDAluno, _AnoLectivoInteiro - 1)
        End If

        Dim AnoTentativoTurma As String = ""
        Dim Turma As String = ""
        Dim FKTurma As Int32 = 0

        ' Each entry is "year#class#classKey". Years and classes are joined with " / ", and
        ' FKTurma keeps only the last entry's key. For "10#A#5" and "11#B#7" the result is Ano "10
        ' / 11", Turma "A / B" and FKTurma 7.
        For i As Integer = 0 To listaTurma.Count - 1

            Dim valoresTurma As String() = Split(listaTurma(i), "#")

            If (Trim(AnoTentativoTurma) = "") Then
                AnoTentativoTurma = valoresTurma(0)
            Else
                AnoTentativoTurma = AnoTentativoTurma & " / " & valoresTurma(0)
            End If

            If (Trim(Turma) = "") Then
                Turma = valoresTurma(1)
            Else
                Turma = Turma & " / " & valoresTurma(1)
            End If

            FKTurma = CInt(valoresTurma(2))
        Next

        ' The enrolment is looked up again from FKTurma, independently of the enrolment id stored
        ' in _ListaPKsAlunos. When no class was found, FKTurma is 0.
        IDMatricula = ServicoMatricula.DaIDMatriculaAluno(IDAluno, FKTurma, "")

        Dim ParentescoEE As String = "" 'Muda entidade responsável

        Dim NomeEE As String = ""
        Dim TelemovelEE As String = ""
        Dim EmailEE As String = ""

        Dim LocalidadeEE As String = ""
        Dim ResidenciaEE As String = ""
        Dim ResidenciaAluno As String = ""

        Dim FKEE As Integer = 0

        If IDMatricula <> 0 Then 'Muda entidade responsável

            Dim matricula As New DAL.Matricula(IDMatricula)

            If matricula.EncarregadoEducacaoHasValue Then

                FKEE = matricula.EncarregadoEducacao

                ' Guardian data arrives as a positional string list. The indices read below (0, 1,
                ' 7, 8, 10, 16, 20, 22) must match the service's column order.
                Dim listaDadosEE As List(Of String) = ServicoMatricula.DaDadosEncarregadoEducacao(FKEE)

                If listaDadosEE.Count <> 0 Then

                    Dim parEECod As String = listaDadosEE(0)

                    ' Index 0 holds a numeric kinship code that is resolved to its description.
                    Dim ParentescoEECod As InovarDal.DALMISI.Parentesco_Misi = New InovarDal.DALMISI.Parentesco_Misi(CInt(parEECod))
                    If Not (ParentescoEECod.IsNew) Then
                        ParentescoEE = ParentescoEECod.Parentesco
                    End If

                    NomeEE = listaDadosEE(1)
                    TelefoneEE = listaDadosEE(7)

                    TelemovelEE = listaDadosEE(8)
                    EmailEE = listaDadosEE(10)

                    ResidenciaEE = listaDadosEE(20)
                    ' Index 22 is stored as ResidenciaAluno, but it is passed to the report only
                    ' as EnquadramentoEE.
                    ResidenciaAluno = listaDadosEE(22)

                    Dim FKFreguesiaEE = CInt(listaDadosEE(16))

                    ' A parish key of 0 means none, so no lookup is done and LocalidadeEE stays
                    ' blank.
                    If FKFreguesiaEE <> 0 Then
                        Dim FreguesiaEE As InovarDal.DALMISI.Freguesias_Misi = New InovarDal.DALMISI.Freguesias_Misi(FKFreguesiaEE)
                        If Not (FreguesiaEE.IsNew) Then
                            LocalidadeEE = FreguesiaEE.Freguesia
                        End If
                    End If

                End If

            End If

        End If

        Dim _LegendaEnquadramento As New List(Of Legenda)

        ' The legend holds every enquadramento option (id and description) and is built only when
        ' the dialog asked for it.
        If _IncluirEnquadramentosEE Then

            Dim listaEnquadramentos As List(Of InovarServices.EnumsIgefe.EnumBase) = InovarServices.EnumsIgefe.Enquadramento.Lista()
            listaEnquadramentos.ForEach(Sub(x)
                                            _LegendaEnquadramento.Add(
                                                New SubLegenda.Legenda(x.Id, x.Descricao)
                                            )
                                        End Sub)

        End If

        Dim _ConsentimentosEE As New List(Of Consentimento)

        If _IncluirConsentimentosEE Then

            ' Each consent is labelled "Id - Descricao" and starts unticked (False), giving a
            ' blank form to fill in by hand.
            Dim listaConsentimentos As List(Of InovarServices.EnumsIgefe.EnumBase) = InovarServices.EnumsIgefe.Consentimento.Lista(New List(Of String))

            _ConsentimentosEE = listaConsentimentos.Select(Function(x)
                                                               Return New SubConsentimentos.Consentimento(x.Id & " - " & x.Descricao, False
                                                               )
                                                           End Function
            ).ToList()

        End If

        Dim alunoFoto As InovarProfissionalDAL.DALIMAGENS.Imagem
        Dim fotoAluno As Byte()

        ' The photo is fetched by matching the student key against the Fk_Aluno column of the
        ' images table.
        alunoFoto = New InovarProfissionalDAL.DALIMAGENS.Imagem(InovarProfissionalDAL.DALIMAGENS.Imagem.Fk_AlunoColumn.ColumnName, IDAluno)
        fotoAluno = alunoFoto.ImagemX

#End Region

        Dim construtor As New Relatorios.Profissional.P108.Construtor
        With construtor
            .AnoInicioFim = _AnoInicioFim
            .NomeCurso = _NomeCurso
            .NomeMod = "Mod. P108"
        End With

        Dim formula As New Relatorios.Profissional.P108.Formula
        With formula
            .Ano = AnoTentativoTurma
            ' Here + binds before &, so the sums are computed before joining. With a school year
            ' of 100, AnoLetivo and AnoLetivoSeguinte are "101/102" and AnoLetivoCorrente is
            ' "100/101".
            .AnoLetivo = _AnoLectivoInteiro + 1 & "/" & _AnoLectivoInteiro + 2
            .AnoLetivoCorrente = _AnoLectivoInteiro & "/" & _AnoLectivoInteiro + 1
            .AnoLetivoSeguinte = _AnoLectivoInteiro + 1 & "/" & _AnoLectivoInteiro + 2
            .EmailAluno = alunoActivo.Email
            .EmailEE = EmailEE
            .Foto = fotoAluno.ToImage
            .LocalidadeAluno = NomeFreguesia
            .LocalidadeEE = LocalidadeEE
            .MostraAutorizacaoSaida = _MostraOpcoesSaida
            .MostraLicenciamento = _MostraLicencaNosRelatorios
            .NomeAluno = alunoActivo.Nome
            .NomeEE = NomeEE
            .NumeroSigo = NumSigo
            .NumProcesso = CStr(alunoActivo.NumeroProcesso)
            .Observacoes = _Observacoes
            .ParentescoEE = ParentescoEE
            .ResidenciaAluno = alunoActivo.Residencia()
            .ResidenciaEE = ResidenciaEE
            .TelefoneAluno = alunoActivo.TELEFONE1()
            .TelefoneEE = TelefoneEE
            .TelemovelAluno = alunoActivo.Telemovel()
            .TelemovelEE = TelemovelEE
            .Turma = Turma
            .MostraConsentimentos = _IncluirConsentimentosEE
            .MostraEnquadramento = _IncluirEnquadramentosEE
            .LegendaEnquadramento = _LegendaEnquadramento
            .ConsentimentosEE = _ConsentimentosEE
            .EnquadramentoEE = ResidenciaAluno
            .LegendaFolhaSeparada = _LegendaFolhaSeparada

            ' For every other school, DescricaoQuemAssina keeps whatever default the formula
            ' object has.
            If _NifEscola = "504595067" Then 'Nesta escola a Mod. P108 deve ser assinada pela Secretaria
                .DescricaoQuemAssina = "A Secretaria: _______________________________"
            End If

        End With

        Dim newReport As New Relatorios.Profissional.P108(construtor)
        newReport.SetToReport(formula)

        ' Pages accumulate on the button until MostraResultado publishes them.
        AddPage(newReport, DownloadContentType.PDF, False)

    End Sub

    ''' <summary>
    ''' Writes RGPD access logs for this print: one entry covering the students' address and phone
    ''' fields, and then one covering the guardians' equivalent fields.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Int32), LFKEE As List(Of Int32))

        ' With no students there is nothing to log, and the guardian step is skipped as well.
        If LFKAlunos.Count = 0 Then
            Return
        End If

        Dim camposRGPD As List(Of String) = {"Morada", "Telefone", "Telemóvel"}.ToList()
        Dim listaEntidade As List(Of RGPD.RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)

        Dim RGPD_Logs As List(Of RGPD.RGPD_Log) = New List(Of RGPD.RGPD_Log)
        ' The action text is "short name-long name", built from ButtonText and ButtonToolTip.
        Dim Acao As String = String.Format("{0}-{1}", NomeReduzidoRelatorio, NomeExtensoRelatorio)

        RGPD_Logs.Add(RGPD_Helper.BuildLog(_IP, Acao, listaEntidade, camposRGPD, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession().User)))

        If RGPD_Logs.Any() Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(RGPD_Logs)
        End If

        ' Guardian logging is skipped when no guardian keys were found, while the student log
        ' above is already saved.
        If LFKEE.Count = 0 Then
            Return
        End If

        camposRGPD = {"Morada EE", "Telefone EE", "Telemóvel EE"}.ToList()
        listaEntidade = InovarServices.RGPD_Helper.GetEntidadesEncEduProfissional(LFKEE)

        RGPD_Logs = New List(Of RGPD.RGPD_Log)
        RGPD_Logs.Add(RGPD_Helper.BuildLog(_IP, Acao, listaEntidade, camposRGPD, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession().User)))

        If RGPD_Logs.Any() Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(RGPD_Logs)
        End If

    End Sub

End Class

''' <summary>
''' Report button that prints the exam calendar of the active recovery period, for one teacher or
''' for all teachers.
''' </summary>
Public Class P109
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public Sub New(ByVal nomeMenu As String)

        NomeOriginalBotao = "P109"
        ButtonToolTip = "Calendário de provas por docente"
        ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim Result = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                Result(e) = False
            Next
            Return Result

        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print

        _send = send

        Print()

    End Sub

    Private Sub Print()

        Dim client = New JEscolherAluno_Todos_SeleccionadoProfissional()

        client.PopulateForm("Docente Selecionado", "Todos os Docentes", False, False, False)
        client.PodeImprimir = AddressOf ConfiguraImpressao
        client.ShowDialog()

    End Sub

    Private Sub ConfiguraImpressao(ByVal Todos As Boolean, ByVal ImpWord As Boolean, ByVal ImpExcel As Boolean,
                                  ByVal AssinaturaServicosAdministracaoEscolar As Boolean, ByVal nomeReduzido As Boolean)

        Dim servicoProvas As New DAL.ProvasRecuperacaoService
        Dim servicoImpressoes As New DAL.ImpressoesService
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim TabAux As New DataTable

        ' FKDocente stays 0 when all teachers are requested, and that 0 is passed to
        ' ImprimirMapa109.
        Dim FKDocente As Int32 = 0
        If Not Todos Then
            FKDocente = sessao.Report.FK_Professor
            If (FKDocente = 0) Then
                MyMsg.W("Não indicou o(a) docente que pretende imprimir.", "Impressões")
                Return
            End If
        End If

        ' Uses the recovery period that is active for this school and the session's vocational
        ' school year.
        Dim epocaRecuperacao = servicoProvas.DaEpocaRecuperacaoActiva(appHelper.Escola.ID, sessao.AnoLectivoProfissional.AnoLectivoInteiro)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        TabAux = servicoImpressoes.ImprimirMapa109(epocaRecuperacao.PK_EpocaRecuperacao, FKDocente)

        ' An empty result shows a warning and exports nothing.
        If (TabAux.Rows.Count = 0) Then
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Return
        End If

        ' The Using block disposes the Crystal report after export.
        Using report = New P109_RelacaoProfessores_EpocaRecuperacao

            report.Database.Tables.Item(0).SetDataSource(TabAux)
            report.Subreports(0).Database.Tables.Item(0).SetDataSource(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            report.Subreports(1).Database.Tables.Item(0).SetDataSource(appHelper.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Text formula fields are wrapped in single quotes so Crystal treats them as string
            ' literals.
            report.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(appHelper.Escola_Profissional.NomeImpressao) & "'"

            report.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            report.DataDefinition.FormulaFields.Item("NumEpocaRecuperacao").Text = "'" & epocaRecuperacao.Nome_Epoca & "'"

            report.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P109'"
            report.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(appHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & appHelper.Config_profissional.NomeEmpresaNosRelatorios & "'"
            ' The boolean is concatenated unquoted, giving True or False as a Crystal boolean
            ' formula.
            report.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = appHelper.Config_profissional.MostraLicencaNosRelatorios & ""

            ' The PDF is sent straight to the user as a download and is not stored in _pdf.
            Me.SendFile(report.ExportToStream(DownloadContentType.PDF.ToCrystalFormat), "Calendario_Epoca_Recuperacao.pdf", DownloadContentType.PDF)

        End Using

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

End Class
