' Builds the P062 final assessment sheet for one or more vocational classes and publishes it as a
' single document. The constructor labels the button and records whether it was opened from the
' reports menu. Print gathers the class IDs and shows an options dialog, and that dialog's
' callback GeraMapa copies school settings into fields. GeraMapa then starts an async task in
' which ImprimirMapa adds one page per class and MostraPDFGerado publishes the result or shows the
' captured error. Print must run before GeraMapa, because GeraMapa reads _MyApp, which only Print
' assigns.
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms
Imports i9.Services.Reports
Imports System.IO
Imports InovarProfissionalDAL
Imports InovarMais.Core
Imports InovarAlunos.Functions.Documentos
Imports InovarServices.Funcoes

Public Class P062
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' nomeMenu is compared in upper case, so any casing of "Relatórios" selects multi-class mode,
    ''' and every other menu name selects single-class mode.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P062"
        ' The button caption comes from EscolaService, which receives the menu name and the report
        ' code in two argument positions.
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Pauta de avaliação final"

        If nomeMenu.ToUpper = "RELATÓRIOS" Then
            _VeioDoMenuRelatorios = True
        Else
            _VeioDoMenuRelatorios = False
        End If

        ' A button click is routed to the parameterless Print, which leaves _send at its current
        ' value.
        Me.SetActionToPrintClick(
          AddressOf Print
        )

    End Sub

    ''' <summary>
    ''' _send starts as True and is read only in MostraPDFGerado, where it goes to
    ''' PublishWithFileName. Print(send) sets it before starting the normal flow.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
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

    ''' <summary>
    ''' Every enum member is first set to False so the dictionary has a key for each value. Only
    ''' Turma and Turmas are then marked as required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim tmp As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                tmp(val) = False
            Next
            tmp(ReportDataNeeded.Turma) = True

            tmp(ReportDataNeeded.Turmas) = True

            Return tmp
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' _pdf stays Nothing until MostraPDFGerado publishes successfully. After an error it keeps
    ''' whatever the previous run stored.
    ''' </summary>
    Dim _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' These services are created once per button instance and reused for every class in
    ''' ImprimirMapa.
    ''' </summary>
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService


#Region " Vars "
    Dim _MyApp As ApplicationHelper
    'Info Escola
    Dim _IDDaEscola As Integer = 0

    ''' <summary>
    ''' _LIDTurma is cleared at the start of each Print, so class IDs never carry over between runs.
    ''' </summary>
    Dim _LIDTurma As New List(Of Integer)
    Dim _NomeTurma As String = ""
    Dim _OrdemPautaAlfabetica As Boolean = False
    Dim _LogotiposRelatoriosDataTable As New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _EscolaNomeCargoOrgaoGestao As String = ""
    Dim _EscolaConcelhoFreguesiaImprimir As String = ""

    Dim _RelatorioEmExcel As Boolean = False
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False

    Dim _TipoRelatorio As DownloadContentType
    Dim _ErroBarraProgresso As String = ""
    Dim _Relatorio As Stream = Nothing

    Dim _MediaDisciplinaCursoDecl139 As Boolean = False
    Dim _SemRegistoFaltas As Boolean = False
    Dim _VeioDoMenuRelatorios As Boolean = False
    ''' <summary>
    ''' _anoLectParaPortaria235 is a threshold year. ImprimirMapa compares each course's starting
    ''' year against it to decide the TAS flag.
    ''' </summary>
    Dim _anoLectParaPortaria235 As Integer = 0

    Dim _CodigoEscolaMISI As String = ""
    Dim _NumPautaTurmaProcesso As Boolean = False
#End Region

#Region " Print "

    Private Sub Print()
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim sessionHlp As SessionHelper = SessionHelper.GetFromSession

        Dim _ServicoCursoNew As New InovarProfissionalDAL.DAL.CursoServiceNew
        ' The threshold is fetched again on every print rather than cached.
        _anoLectParaPortaria235 = _ServicoCursoNew.GetAnoLetivoParaPortaria235("", False)

        _MyApp = app
        _LIDTurma.Clear()

        ' From the reports menu, every class key in the session selection is used once and
        ' duplicates are skipped. Otherwise only the single class stored for the P014 sheets is
        ' printed.
        If Me._VeioDoMenuRelatorios Then
            For Each el In sessionHlp.Report.Turmas
                If Not _LIDTurma.Contains(el.Key) Then
                    _LIDTurma.Add(el.Key)
                End If
            Next
        Else
            _LIDTurma.Add(sessionHlp.ReportProfissional.FKTurma_ParaPautasP014)
        End If

        Dim FormEscolherDadosP062 As New JEscolherDadosP062
        ' Nothing is generated here. Generation starts only when the dialog invokes this delegate
        ' with an output type and its two options.
        FormEscolherDadosP062.PodeImprimir = AddressOf GeraMapa
        ' The dialog is always populated from the single session class, even when several classes
        ' were selected from the menu.
        FormEscolherDadosP062.PopulateForm(SessionHelper.GetFromSession.ReportProfissional.FKTurma_ParaPautasP014)
        FormEscolherDadosP062.ShowDialog()

    End Sub

    Private Sub GeraMapa(ByVal Tipo As DownloadContentType, ByVal MediaDisciplinaCursoDecl139 As Boolean, ByVal SemRegistoFaltas As Boolean)
        Dim sessionHlp As SessionHelper = SessionHelper.GetFromSession

#Region " Passagem parametros, caracteristicas Escola "
        ' School and configuration values are copied into fields here, so ImprimirMapa reads them
        ' from fields instead of from _MyApp or the session.
        _IDDaEscola = _MyApp.Escola.ID
        _OrdemPautaAlfabetica = _MyApp.Config_profissional.OrdenarPautaAlfabeticamente

        _LogotiposRelatoriosDataTable = _MyApp.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = _MyApp.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sessionHlp.AnoLectivoProfissional.AnoLectivoTexto
        _EscolaNomeCargoOrgaoGestao = _MyApp.Escola.TipoOrgaoGestao
        _EscolaConcelhoFreguesiaImprimir = _MyApp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir

        ' True only when the chosen output type is ExcelIO.
        _RelatorioEmExcel = (Tipo = DownloadContentType.ExcelIO)

        _LicenciadoNosRelatorios = _MyApp.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = _MyApp.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = _MyApp.Config_profissional.MostraLicencaNosRelatorios
#End Region

        _TipoRelatorio = Tipo
        _Relatorio = Nothing

        _MediaDisciplinaCursoDecl139 = MediaDisciplinaCursoDecl139
        _SemRegistoFaltas = SemRegistoFaltas

        Me._CodigoEscolaMISI = _MyApp.Escola_Profissional.CodigoMISI

        _NumPautaTurmaProcesso = _MyApp.Config_profissional.NumPautaTurmaProcesso

        ' ImprimirMapa is the work step and MostraPDFGerado is the completion step. The value 300
        ' is passed through unchanged to StartAsyncTask.
        Me.StartAsyncTask(AddressOf ImprimirMapa, AddressOf MostraPDFGerado, 300)
    End Sub

    Private Sub ImprimirMapa()
        _ErroBarraProgresso = ""
        ' An exception stops the loop, and its text is kept in _ErroBarraProgresso instead of
        ' being rethrown. MostraPDFGerado then shows it and publishes nothing.
        Try
            ' Classes whose query returns zero rows are skipped without a page. If every class is
            ' empty, no pages are added before publishing.
            For Each IDTurma As Integer In _LIDTurma

                Dim dt As DataTable = Me.ServicoImpressoes.ImprimirMapa062(IDTurma, _IDDaEscola, _OrdemPautaAlfabetica, _MediaDisciplinaCursoDecl139, _CodigoEscolaMISI, _NumPautaTurmaProcesso)
                If dt.Rows.Count <> 0 Then

                    Me._NomeTurma = Me.ServicoTurma.DaNomeDaTurma(IDTurma, False)

                    ' Footer titles, names and visibility flags are looked up separately for each
                    ' class.
                    Dim footer = GetFooterDataPautaFrequencia(IDTurma)

                    ' The title gets the suffix " (sem registo de faltas)" only when that option
                    ' was chosen. The number column is headed "Nº Processo" when
                    ' NumPautaTurmaProcesso is on and "Número" otherwise.
                    Dim constru As New Relatorios.Profissional.P62.Construtor With {
                        .AnoInicioFim = Me.ServicoTurma.DaAnoInicioFimCurso(IDTurma),
                        .AnoLetivo = _AnoLectivoTexto,
                        .CargoDireccao = footer.OrgaoGestao,
                        .NomeDireccao = footer.NomeOrgaoGestao,
                        .EscondeDataRelatorio = footer.EscondeData,
                        .EscondeDiretor = footer.EscondeDiretor,
                        .EscondeDT = footer.EscondeDT,
                        .EscondeSecretario = footer.EscondeSecretario,
                        .LocalidadeEscola = FazTexto(_EscolaConcelhoFreguesiaImprimir),
                        .NomeCurso = Me.ServicoCurso.DaNomeCursoPelaTurma(IDTurma),
                        .NomeMod = "Mod. P062",
                        .NomeTurma = _NomeTurma,
                        .RelatorioExcel = (_TipoRelatorio = DownloadContentType.ExcelIO),
                        .TituloSecretario = footer.TituloSecretario,
                        .NomeSecretario = footer.Secretario,
                        .TituloDT = footer.TituloDocente,
                        .NomeDT = footer.DT,
                        .TituloRelatorio = If(_SemRegistoFaltas, " (sem registo de faltas)", ""),
                        .TituloColunaNumeroProcesso = If(_NumPautaTurmaProcesso, "Nº Processo", "Número")
                    }

                    Dim UtilizaTAScursosProfissionais As Boolean = False
                    Dim servico_TR As New InovarProfissionalDAL.DAL.TurmaWebService
                    ' The flag is True when the course's starting year is greater than or equal to
                    ' the threshold. For example, a threshold of 2020 with a start of 2020 or 2021
                    ' gives True, and a start of 2019 gives False.
                    Dim AnoEscolaridadeCurso = servico_TR.GetAnoInicialCursoDaOferta_PelaOfertaOuMatriculaIDTurma(0, 0, IDTurma)
                    If AnoEscolaridadeCurso >= _anoLectParaPortaria235 Then UtilizaTAScursosProfissionais = True

                    Dim report As New Relatorios.Profissional.P62(constru, _SemRegistoFaltas, UtilizaTAScursosProfissionais)

                    report.AddSource(dt)

                    ' Pages accumulate on the button and are only published in MostraPDFGerado.
                    Me.AddPage(report, _TipoRelatorio)
                End If
            Next
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            ' The task is marked finished in Finally, so it completes whether the loop ended
            ' normally or threw.
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Sub MostraPDFGerado()
        ' An error text made only of whitespace counts as no error.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' The published bytes are stored in _pdf and exposed through PDF. The file name is fixed
        ' as "Pauta_Avaliacao_Final".
        _pdf = Me.PublishWithFileName(_send, _TipoRelatorio, "", "Pauta_Avaliacao_Final")
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

#End Region

    ''' <summary>
    ''' Holds the signature captions and names for a class's footer. Each Esconde flag set to True
    ''' means that item is hidden.
    ''' </summary>
    Public Class FooterDataPautaFrequencia
        Public Property TituloSecretario As String
        Public Property Secretario As String
        Public Property TituloDocente As String
        Public Property DT As String
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String

        Public Property EscondeData As Boolean
        Public Property EscondeDiretor As Boolean
        Public Property EscondeDT As Boolean
        Public Property EscondeSecretario As Boolean
    End Class

    Public Function GetFooterDataPautaFrequencia(ByVal pkTurma As Integer) As FooterDataPautaFrequencia
        Dim res As New FooterDataPautaFrequencia

        ' For class 0 the result keeps its defaults: Nothing for every string and False for every
        ' flag, so nothing is hidden.
        If pkTurma = 0 Then Return res

        Dim servTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim u = New InovarServices.GLOBAL_.UtilService

        Dim Info = New InovarServices.DadosExtraTurmaProfissionalService().Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)

        ' DT and Secretario are set only when this lookup returns an object. A blank name becomes
        ' "", and a non-blank name is shortened and capitalised by UtilService.
        Dim DTSecretario As InovarServices.DALDTOs.DTODiretorTurmaSecretario = InovarServices.GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(True, pkTurma)

        If Not DTSecretario Is Nothing Then
            res.DT = If(Not String.IsNullOrWhiteSpace(DTSecretario.diretorTurmaNome), u.ReduzNomeEColocaPriLetraMaiuscula(DTSecretario.diretorTurmaNome), "")
            res.Secretario = If(Not String.IsNullOrWhiteSpace(DTSecretario.secretarioNome), u.ReduzNomeEColocaPriLetraMaiuscula(DTSecretario.secretarioNome), "")
        End If

        'Secretario
        res.TituloSecretario = If(Not String.IsNullOrWhiteSpace(Info.Secretario), "O(A) " & Info.Secretario, "O(A) Secretário(a)")
        'Diretor de Turma
        res.TituloDocente = If(Not String.IsNullOrWhiteSpace(Info.DT), Info.DT, "O(A) Diretor(a) de Turma")
        'Diretor
        res.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(Info.Diretor), Info.Diretor, "O(A) " & _MyApp.Escola.TipoOrgaoGestao)
        ' Unlike the captions above, which fall back to fixed default texts when the class setting
        ' is blank, the management name always comes from the school record.
        res.NomeOrgaoGestao = u.ReduzNomeEColocaPriLetraMaiuscula(_MyApp.Escola.NomeOrgaoGestao)

        ' The class settings store which items are active, so each value is inverted. For example,
        ' DataAtiva = False gives EscondeData = True.
        res.EscondeData = Not Info.DataAtiva
        res.EscondeDiretor = Not Info.DiretorAtivo
        res.EscondeDT = Not Info.DTAtivo
        res.EscondeSecretario = Not Info.SecretarioAtivo

        Return res
    End Function

End Class
