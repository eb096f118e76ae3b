' Builds a Telerik PDF report of average grades for completed modules or subjects of the
' current-year class. Print copies the session and configuration values it needs into fields, then
' opens the options dialog. The dialog's callback, ImprimeMapa017, stores the two choices and
' starts an asynchronous task: GeraDataTable runs as the task body and MostraResultado runs
' afterwards. GeraDataTable reads the class, school and labels from those fields, adds the report
' page, and records any exception text in _ErroBarraProgresso. MostraResultado either shows that
' text or publishes the result into _pdf, so the calls must happen in that order.
Imports InovarProfissionalDAL
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core
Imports Relatorios.Profissional
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports Telerik.Reporting
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms

Public Class P017
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf() As Byte

    Private ReadOnly ServicoCurso As New DAL.CursoService
    Private ReadOnly ServicoImpressoes As New DAL.ImpressoesService
    Private ReadOnly ServicoTurma As New DAL.TurmaService

    ''' <summary>
    ''' These fields are filled by Print before the dialog opens and read later by GeraDataTable,
    ''' which uses them instead of the session and application objects.
    ''' </summary>
    Private _IDTurma As Integer = 0
    Private _NomeTurma As String = ""
    Private _TodosAnos As Boolean = False

    Private _IDDaEscola As Integer = 0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""

    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False

    ''' <summary>
    ''' Set by ImprimeMapa017 from the dialog. Both are passed to the service, and _MediaPorModulos
    ''' also chooses the report title.
    ''' </summary>
    Private _MostraSempreMediaglobal As Boolean = False
    Private _MediaPorModulos As Boolean = False

    Private _ListaPDF As New List(Of IO.Stream)
    ''' <summary>
    ''' An empty value means success. GeraDataTable clears it at start and fills it on an exception,
    ''' and MostraResultado checks it before publishing.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Sub New(nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P017"
        ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P017")
        ButtonToolTip = "Média das Classificações dos Módulos/Disciplinas Concluídos"
        SetActionToPrintClick(Sub() Print())
    End Sub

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
    ''' Every value is False, so no data is requested; the class is resolved inside Print from the
    ''' current school year.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each r In [Enum].GetValues(GetType(ReportDataNeeded))
                d(r) = False
            Next

            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim S As SessionHelper = SessionHelper.GetFromSession
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' The class id comes from the session's report state for the current school-year text, and
        ' the class name is looked up from that id.
        _IDTurma = S.ReportProfissional.GetIdTurmaPeloAnoLetivo(S.AnoLectivoProfissional.AnoLectivoTexto)
        _NomeTurma = ServicoTurma.DaNomeDaTurma(_IDTurma, App.Config_profissional.AnoCurricular123)
        _IDDaEscola = App.Escola.ID
        _LogotiposRelatoriosDataTable = App.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = App.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = S.AnoLectivoProfissional.AnoLectivoTexto

        _LicenciadoNosRelatorios = App.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = App.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = App.Config_profissional.MostraLicencaNosRelatorios

        _ListaPDF = New List(Of IO.Stream)

        VerificaImpressaoMapaP017()
    End Sub

    Private Sub VerificaImpressaoMapaP017()
        Dim frm As New JEscolherDadosP017()
        frm.PodeImprimir = AddressOf ImprimeMapa017
        frm.ShowDialog()
    End Sub

    Private Sub ImprimeMapa017(MostraSempreMediaglobal As Boolean, MediaPorModulo As Boolean)
        _MostraSempreMediaglobal = MostraSempreMediaglobal
        _MediaPorModulos = MediaPorModulo

        ' GeraDataTable is the task body and MostraResultado runs after it; the third argument is
        ' passed through unchanged.
        Me.StartAsyncTask(AddressOf GeraDataTable, AddressOf MostraResultado, 300)
    End Sub
    Private Sub GeraDataTable()
        ' Cleared first so that an error left from an earlier run is not shown again.
        _ErroBarraProgresso = ""

        Try
            Dim DT As DataTable = ServicoImpressoes.ImprimirClassificacaoModulosConcluidos(_IDTurma, _IDDaEscola, _MostraSempreMediaglobal, _MediaPorModulos)
            ' An empty result leaves through Finally, so the task is still marked finished, but no
            ' page is added and no error is recorded.
            If DT.Rows.Count = 0 Then Exit Sub

            Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
            Dim TextoRel As String = ""
            ' The title depends on whether the average is per subject or per module.
            If Not _MediaPorModulos Then
                TextoRel = "Média das Classificações das Disciplinas Concluídas"
            Else
                TextoRel = "Média das Classificações dos Módulos Concluídos"
            End If

            Dim Cabecalho As New P17.Construtor With {
                .AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(_IDTurma),
                .AnoLetivo = _AnoLectivoTexto,
                .NomeCurso = NomeCurso,
                .NomeMod = "Mod. P017",
                .NomeTurma = _NomeTurma,
                .TituloRelatorio = TextoRel
            }

            Dim R As New P17(Cabecalho)

            Dim Formulas As New List(Of P17.Formula)

            ' One Formula is built per row. Each numeric column is parsed with the invariant
            ' culture, so "12.5" reads as 12.5 whatever the server locale. A value Double.Parse
            ' cannot read throws, which lands in Catch, so the report gets no page. Columns
            ' Cient1–Cient4 fill properties Client1–Client4.
            For Each L As DataRow In DT.Rows
                Dim F As New P17.Formula With {
                    .Client1 = Double.Parse(L.Try("Cient1"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Client2 = Double.Parse(L.Try("Cient2"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Client3 = Double.Parse(L.Try("Cient3"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Client4 = Double.Parse(L.Try("Cient4"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Tec1 = Double.Parse(L.Try("Tec1"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Tec2 = Double.Parse(L.Try("Tec2"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Tec3 = Double.Parse(L.Try("Tec3"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Tec4 = Double.Parse(L.Try("Tec4"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .SCul1 = Double.Parse(L.Try("SCul1"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .SCul2 = Double.Parse(L.Try("SCul2"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .SCul3 = Double.Parse(L.Try("SCul3"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .SCul4 = Double.Parse(L.Try("SCul4"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Glb1 = Double.Parse(L.Try("Glb1"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Glb2 = Double.Parse(L.Try("Glb2"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Glb3 = Double.Parse(L.Try("Glb3"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Glb4 = Double.Parse(L.Try("Glb4"), System.Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture),
                    .Nome = L.Try("Nome"),
                    .NumProcesso = L.Try("NumProcesso")
                }
                Formulas.Add(F)
            Next

            R.AddSource(Formulas)

            Me.AddPage(R, DownloadContentType.pdf, False)
        Catch ex As Exception
            ' The message and the stack trace are joined with a blank line, and MostraResultado
            ' shows the combined text.
            _ErroBarraProgresso = ex.Message.ToString & vbNewLine & vbNewLine & ex.StackTrace.ToString
        Finally
            ' Runs whether the body ends normally, exits early on an empty table, or throws, so
            ' the async task is always marked finished.
            SetAsyncTaskAsFinished()
        End Try

    End Sub
    Private Sub MostraResultado()
        ' Trim makes a whitespace-only value count as no error. When there is an error, the
        ' message is shown and nothing is published, so _pdf keeps its previous value.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        ' _send decides how PublishWithFileName delivers the file; the returned bytes are kept in
        ' _pdf and exposed by the PDF property.
        _pdf = PublishWithFileName(_send, DownloadContentType.pdf, ".pdf", "Media_Alunos_Modulos_Concluidos", False)
        Me.Cursor = Cursors.Default
    End Sub

End Class
