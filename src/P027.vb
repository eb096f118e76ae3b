' Produces a date-ranged register of lesson summaries, one Telerik P27 report per class, for the
' professional level. Print copies configuration into fields, picks a default class from where the
' button was opened, and shows a date-range dialog. It wires the dialog to one of three callbacks:
' the courses-menu one, the reports-menu one, or the default. Each callback stores the dialog
' options, may replace _ListaTurmas, then starts the GeraRelatorio and MostrarPDFGerado task.
' GeraRelatorio adds a page per class with rows through AddPage, and MostrarPDFGerado publishes
' the pages or shows the captured error.
Imports System.IO
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarServices.EnsinoBasico
Imports Telerik.Reporting
Imports InovarMais.Reporting
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports Relatorios.Common
Imports Relatorios.Profissional

Public Class P027
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton


    ''' <summary>
    ''' True downloads the result; False publishes it instead, through the _send argument of
    ''' PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Private ServicoCurso As New CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' Set once by the constructor; together with _VeioDoMenuRelatorios, it decides the default
    ''' class, the dialog setup and which callback Print wires.
    ''' </summary>
    Private VeioDoMenuCursos As Boolean = False
    Private _VeioDoMenuRelatorios As Boolean = False
    ''' <summary>
    ''' Raised at the very start of Print, before any state is copied or the dialog is shown.
    ''' </summary>
    Public Event ClicouBotao()
    Private _IDDaEscola As Integer = 0
    Private _AnoLectivoPeriodoActivo As Integer = 0
    ''' <summary>
    ''' Passed to ImprimirSumariosDocente for every class.
    ''' </summary>
    Private _ConfigOrdemNAturalModulos As Boolean = False

    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False

    Private _ListaPDF As New List(Of Stream)
    Private _ListaTurmas As New List(Of Integer)

    ''' <summary>
    ''' The date range chosen in the dialog, applied to every class in the run.
    ''' </summary>
    Private _DataDe As Date
    Private _DataAte As Date
    Private _ImprimeFCT As Boolean = True
    Private _AnoCurricular123 As Boolean = False
    Private _MostraDataImpressao As Boolean = True
    Private _SumariosPorHoraInicioFim As Boolean = False
    Private _AlunosPorNumeroProcesso As Boolean = True
    ''' <summary>
    ''' Changed only when configuration enables summaries by start and end hour; see
    ''' TrataIncluirHoraInicioFim.
    ''' </summary>
    Private _IncluirHoraInicioFim As Boolean = False
    Private _NIFEscola As String

    Private _ErroBarraProgresso As String = ""

    Public Sub New(VeioDoMenuCursos As Boolean, nomeMenu As String, VeioDoMenuRelatorios As Boolean)
        Me.NomeOriginalBotao = "P027"

        Me.ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P027")

        Me.ButtonToolTip = "Registo de Sumários por Data"
        Me.VeioDoMenuCursos = VeioDoMenuCursos
        _VeioDoMenuRelatorios = VeioDoMenuRelatorios

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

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
            Return Me.ButtonText
        End Get
    End Property
    Public Overridable ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property
    ''' <summary>
    ''' Of all the data kinds, only Turma and Turmas are requested from the caller.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(value) = False
            Next
            toReturn(ReportDataNeeded.Turma) = True
            toReturn(ReportDataNeeded.Turmas) = True
            Return toReturn
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Private Sub Print()

        Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        RaiseEvent ClicouBotao()

        _IDDaEscola = appHelper.Escola.ID
        _ConfigOrdemNAturalModulos = appHelper.Config_profissional.ConfigOrdemNAturalModulos

        _LogotiposRelatoriosDataTable = appHelper.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = appHelper.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto

        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = appHelper.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = appHelper.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = appHelper.Config_profissional.AnoCurricular123
        _SumariosPorHoraInicioFim = appHelper.Config_profissional.SumariosPorHoraInicioFim
        _NIFEscola = appHelper.Escola_Profissional.NIF

        _ListaPDF.Clear()
        _ListaTurmas.Clear()


        ' The default class is 0. From the reports menu, 0 is added, but that path's callback
        ' replaces the whole list with the session's selected classes. From the courses menu, the
        ' class for the current school year is used; otherwise the session report's class is used.
        Dim turmaMapa As Integer = 0
        If _VeioDoMenuRelatorios = False Then
            If VeioDoMenuCursos Then
                turmaMapa = sessionHelper.ReportProfissional.GetIdTurmaPeloAnoLetivo(sessionHelper.AnoLectivoProfissional.AnoLectivoTexto)
            Else
                turmaMapa = sessionHelper.Report.FK_Turma
            End If
        End If

        _ListaTurmas.Add(turmaMapa)


        ' The allowed range is built from the strings "01-09-" plus the start year and "31-08-"
        ' plus the start year plus one. Because + binds tighter than &, the year is incremented
        ' before concatenation.
        Dim DataMinima As Date = Utils.CDateMinha("01-09-" & sessionHelper.AnoLectivoProfissional.AnoLectivoInteiro)
        Dim DataMaxima As Date = Utils.CDateMinha("31-08-" & sessionHelper.AnoLectivoProfissional.AnoLectivoInteiro + 1)
        ' The three branches differ only in PopulateForm's second argument (True only for the
        ' courses menu) and in the callback wired to PodeImprimir.
        If VeioDoMenuCursos Then

            Dim form As JEscolherIntervaloDatasTurmaProfissional = New JEscolherIntervaloDatasTurmaProfissional With {
                .Data_Minima = DataMinima,
                .Data_Maxima = DataMaxima
            }
            form.PopulateForm(DataMinima, True, True, True, _SumariosPorHoraInicioFim)
            form.PodeImprimir = AddressOf Me.ImprimeMapa027_ComTurmas
            form.ShowDialog()
        Else
            If _VeioDoMenuRelatorios Then

                Dim form As JEscolherIntervaloDatasTurmaProfissional = New JEscolherIntervaloDatasTurmaProfissional With {
                   .Data_Minima = DataMinima,
                   .Data_Maxima = DataMaxima
                }
                form.PopulateForm(DataMinima, False, True, True, _SumariosPorHoraInicioFim)
                form.PodeImprimir = AddressOf Me.ImprimeMapa027_MenuRelatorios
                form.ShowDialog()

            Else

                Dim form As JEscolherIntervaloDatasTurmaProfissional = New JEscolherIntervaloDatasTurmaProfissional With {
                    .Data_Minima = DataMinima,
                    .Data_Maxima = DataMaxima
                }
                form.PopulateForm(DataMinima, False, True, True, _SumariosPorHoraInicioFim)

                form.PodeImprimir = AddressOf Me.ImprimeMapa027
                form.ShowDialog()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Default callback: it keeps the single class added in Print and ignores TodasTurmas.
    ''' </summary>
    Private Sub ImprimeMapa027(DataDe As Date, DataAte As Date, TodasTurmas As Boolean, ImprimeFCT As Boolean,
                               MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean, IncluirHoraInicioFim As Boolean)
        _DataDe = DataDe
        _DataAte = DataAte
        _ImprimeFCT = ImprimeFCT
        _MostraDataImpressao = MostraDataImpressao
        _AlunosPorNumeroProcesso = AlunosPorNumeroProcesso
        TrataIncluirHoraInicioFim(IncluirHoraInicioFim)

        StartAsyncTask(AddressOf GeraRelatorio, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub
    ''' <summary>
    ''' Courses-menu callback: when all classes are chosen, the list is replaced by every available
    ''' class id for the school and year; otherwise it keeps the class from Print.
    ''' </summary>
    Private Sub ImprimeMapa027_ComTurmas(DataDe As Date, DataAte As Date, TodasTurmas As Boolean, ImprimeFCT As Boolean,
                                         MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean, IncluirHoraInicioFim As Boolean)


        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()

        _DataDe = DataDe
        _DataAte = DataAte
        _ImprimeFCT = ImprimeFCT
        _MostraDataImpressao = MostraDataImpressao
        _AlunosPorNumeroProcesso = AlunosPorNumeroProcesso

        If TodasTurmas Then
            ' The wait cursor is shown only around the synchronous class lookup.
            Me.Cursor = Cursors.WaitCursor
            _ListaTurmas = ServicoTurma.DaListaTurmasDisponiveis(appHelper.Escola.ID,
                                      sessionHelper.AnoLectivoProfissional.AnoLectivoInteiro, 2, _AnoCurricular123).Select(Function(x) x.PK_Turma).ToList
            Me.Cursor = Cursors.Default
        End If
        TrataIncluirHoraInicioFim(IncluirHoraInicioFim)
        StartAsyncTask(AddressOf GeraRelatorio, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub
    ''' <summary>
    ''' Reports-menu callback: the list always becomes the keys of the session's Turmas selection,
    ''' and TodasTurmas is ignored.
    ''' </summary>
    Private Sub ImprimeMapa027_MenuRelatorios(DataDe As Date, DataAte As Date, TodasTurmas As Boolean, ImprimeFCT As Boolean,
                                              MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean, IncluirHoraInicioFim As Boolean)

        Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()

        _DataDe = DataDe
        _DataAte = DataAte
        _ImprimeFCT = ImprimeFCT
        _MostraDataImpressao = MostraDataImpressao
        _AlunosPorNumeroProcesso = AlunosPorNumeroProcesso
        _ListaTurmas = sessionHelper.Report.Turmas.Keys.ToList

        TrataIncluirHoraInicioFim(IncluirHoraInicioFim)
        StartAsyncTask(AddressOf GeraRelatorio, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub
    ''' <summary>
    ''' The dialog's hour choice is accepted only when configuration enables summaries by start and
    ''' end hour; otherwise the field is left unchanged.
    ''' </summary>
    Private Sub TrataIncluirHoraInicioFim(incluirHoraInicioFim As Boolean)
        If _SumariosPorHoraInicioFim Then
            _IncluirHoraInicioFim = incluirHoraInicioFim
        End If
    End Sub
    Private Sub GeraRelatorio()
        _ErroBarraProgresso = ""
        Try
            For a = 0 To _ListaTurmas.Count - 1
                Dim idTurma As Integer = _ListaTurmas(a)

                Dim dtSumarios As New DataTable

                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(idTurma, _AnoCurricular123)

                ' The summaries are filtered by the chosen dates, FCT option, curricular-year mode
                ' and numbering order.
                dtSumarios = ServicoImpressoes.ImprimirSumariosDocente(idTurma, _DataDe, _DataAte, 0,
                                                                       _ConfigOrdemNAturalModulos, True,
                                                                       _ImprimeFCT, _AnoCurricular123,
                                                                       _SumariosPorHoraInicioFim, _AlunosPorNumeroProcesso)
                ' A class with no summaries in the range adds no page.
                If dtSumarios.Rows.Count = 0 Then
                    Continue For
                End If
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(idTurma)

                ' Header values for the page are built per class; the course's start and end years
                ' come from the class.
                Dim reportConstruct = New P27.Construtor With {
                    .AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(idTurma),
                    .AnoLetivo = _AnoLectivoTexto,
                    .NomeCurso = NomeCurso,
                    .NomeMod = "Mod. P027",
                    .NomeTurma = NomeTurma,
                    .MostraDataImpressao = _MostraDataImpressao
                }

                ' The second argument is True only when summaries are not recorded by start and
                ' end hour.
                Dim report As New P27(reportConstruct, Not _SumariosPorHoraInicioFim, _IncluirHoraInicioFim)
                report.AddSource(dtSumarios)

                ' Pages accumulate in the base class until MostrarPDFGerado publishes them.
                AddPage(report, DownloadContentType._pdf, False)
            Next
        Catch ex As Exception
            ' The full exception text, including the stack trace, is kept for display.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Finishing in Finally ensures MostrarPDFGerado runs even after a failure.
            SetAsyncTaskAsFinished()
        End Try
    End Sub
    Private Sub MostrarPDFGerado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            ' Pages are published as a PDF under the name Sumarios_Por_Data, downloaded or sent
            ' depending on _send. Unlike P026, _send is not reset here.
            _pdf = PublishWithFileName(_send, DownloadContentType._pdf, "", "Sumarios_Por_Data", False)
        End If
    End Sub
End Class
