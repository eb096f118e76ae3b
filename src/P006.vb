Imports node = InovarDestaques.Node
Imports Enumerations = InovarMais.Core.Shared.Enumerations
Imports XmlDocument = InovarDestaques.XmlDocument
Imports myMessageBox = InovarMais.Core.Web.Form.MessageBox

Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Extensions.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports Telerik.Reporting
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports Reportings = InovarMais.Core.Shared.Enumerations.Reportings
Imports InovarServices.EnsinoBasico
Imports Gizmox.WebGUI.Forms

''' <summary>
''' Implements IHaveDadosSensiveis because teacher NIFs can be printed, and each such print is
''' recorded through SaveRGPD.
''' </summary>
Public Class P006
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Private _send As Boolean = True
    Private _pdf As Byte()
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' These fields take a snapshot of application and session values in CheckImpressao. GeraMapa
    ''' then reads its inputs from them while it runs as the asynchronous task.
    ''' </summary>
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = True
    Private _IDEscola As Integer = 0
    ''' <summary>
    ''' Class IDs to print. The list is rebuilt on every CheckImpressao and may end up empty.
    ''' </summary>
    Private _LTurmas As New List(Of Integer)
    Private _DataInicio As Date
    Private _DataFim As Date
    Private _ValorFormulaMinutosTempos As Double = 0
    ''' <summary>
    ''' One exported PDF stream per class that had data. It is merged in MostrarPDFGerado and
    ''' cleared at the start of each print.
    ''' </summary>
    Private _ListaPDF As New List(Of System.IO.Stream)
    Private _AnoCurricular123 As Boolean = False
    Private _ImprimirNIF As Boolean = False

    ''' <summary>
    ''' Declared with Dim, which in a class is Private, the same as the fields above.
    ''' </summary>
    Dim _ImprimirFCT As Boolean = False
    Dim _SumariosPorHoraInicioFim As Boolean = False
    ''' <summary>
    ''' Stays empty on success. Otherwise it holds the full exception text that MostrarPDFGerado
    ''' shows instead of a PDF.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Caller IP captured for the RGPD log entries.
    ''' </summary>
    Private _IP As String = ""

    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P006"

        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P006")

        ButtonToolTip = "Relação de Horas Leccionadas por Docente"

        SetActionToPrintClick(AddressOf Print)
    End Sub


    ''' <summary>
    ''' Only sets the delivery mode. Because generation finishes in the async completion callback,
    ''' the flag is read and restored there.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dicionario As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each foo As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dicionario(foo) = False
            Next
            Return dicionario
        End Get
    End Property
    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {NivelEnsino.Profissional}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' The date dialog is shown only when the user's E_INOVAR flag is False. Otherwise the click
    ''' does nothing.
    ''' </summary>
    Private Sub Print()

        If SessionHelper.GetFromSession().User.E_INOVAR = False Then
            Dim sessao As SessionHelper = SessionHelper.GetFromSession()

            ' Limits the dates to the school year. In VB + binds tighter than &, so for year 2023
            ' the range is 01-09-2023 to 31-08-2024.
            Dim DataMin As Date = Utils.CDateMinha("01-09-" & sessao.AnoLectivoProfissional.AnoLectivoInteiro)
            Dim DataMax As Date = Utils.CDateMinha("31-08-" & sessao.AnoLectivoProfissional.AnoLectivoInteiro + 1)

            Dim janela As New JEscolherDadosP006()
            janela.Data_Minima = DataMin
            janela.Data_Maxima = DataMax
            AddHandler janela.PodeImprimir, AddressOf CheckImpressao

            janela.PopulateForm(Date.Now.Date, "Imprimir todas as Turmas", True, True)
            janela.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Collects the settings and the class list on the dialog's callback, then hands the report
    ''' generation to an async task.
    ''' </summary>
    Private Sub CheckImpressao(DataDe As Date, DataAte As Date, TodasTurmas As Boolean, ImpNIF As Boolean, ImprimirFCT As Boolean)
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()

        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = app.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sessao.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios

        _IDEscola = app.Escola.ID
        _ValorFormulaMinutosTempos = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()

        _DataInicio = DataDe
        _DataFim = DataAte

        _LTurmas.Clear()
        _ListaPDF.Clear()

        _AnoCurricular123 = app.Config_profissional.AnoCurricular123
        _ImprimirNIF = ImpNIF
        _ImprimirFCT = ImprimirFCT
        _IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _SumariosPorHoraInicioFim = app.Config_profissional.SumariosPorHoraInicioFim

        ' For each offered course, Select Case True takes the first curricular year whose text
        ' equals the current school year and adds that year's class. Courses with no match add
        ' nothing.
        If TodasTurmas = True Then
            For Each curso As DTOCursosOferecidos In ServicoCurso.PreencheCursosDisponiveis(sessao.AnoLectivoProfissional.AnoLectivoInteiro, _IDEscola, 2, app.Config_profissional.AnoCurricular123)
                Select Case True
                    Case curso.Ano1Texto = sessao.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(curso.PK_Turma1)
                    Case curso.Ano2Texto = sessao.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(curso.PK_Turma2)
                    Case curso.Ano3Texto = sessao.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(curso.PK_Turma3)
                End Select

            Next
        Else
            ' Single-class mode looks up the session's class for the current school year text. An
            ' ID of 0 or less leaves the list empty, which ends in the no-records warning.
            Dim IDTurma As Integer = sessao.ReportProfissional.GetIdTurmaPeloAnoLetivo(sessao.AnoLectivoProfissional.AnoLectivoTexto)
            If IDTurma > 0 Then
                _LTurmas.Add(IDTurma)
            End If
        End If


        ' GeraMapa is the background work and MostrarPDFGerado runs when it is marked finished.
        Me.StartAsyncTask(New System.Action(AddressOf GeraMapa), New System.Action(AddressOf MostrarPDFGerado), 300, "", Nothing)

    End Sub

    ''' <summary>
    ''' Builds one PDF per class into _ListaPDF. Classes with no rows are skipped.
    ''' </summary>
    Private Sub GeraMapa()
        Me._ErroBarraProgresso = ""

        Try
            For i As Integer = 0 To _LTurmas.Count - 1
                Dim turma As Integer = _LTurmas(i)
                Dim dtDisciplinas As New DataTable
                Dim StreamPDF As System.IO.Stream = Nothing

                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(turma, _AnoCurricular123)

                dtDisciplinas = ServicoImpressoes.ImprimirRelacaoHorasLeccionadas(
                    turma, _DataInicio.Date, _DataFim.Date, _ValorFormulaMinutosTempos,
                    _ImprimirNIF, _ImprimirFCT, _SumariosPorHoraInicioFim)

                If dtDisciplinas.Rows.Count = 0 Then
                    Continue For
                Else

                    ' When NIFs are printed, the distinct teacher IDs of this class are logged
                    ' before its report is built, so each class with data adds its own log.
                    If _ImprimirNIF = True Then
                        Dim LFKProfessor As List(Of Integer) = dtDisciplinas.Distinct("IDProfessor").ToList

                        Me.SaveRGPD(LFKProfessor)
                    End If

                    Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(turma)

                    Dim rpt As ReportDocument = Nothing
                    ' The SumariosPorHoraInicioFim setting selects which of the two report layouts
                    ' is used.
                    If _SumariosPorHoraInicioFim = False Then
                        '-- Sem Horas
                        rpt = New P06_Relacao_Horas_Leccionadas_Docentes()
                    Else
                        '-- Com Horas
                        rpt = New P06_RelacaoHorasLeccionadasDocentesSemTempo()
                    End If

                    Using rpt
                        rpt.Database.Tables(0).SetDataSource(dtDisciplinas)
                        rpt.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                        rpt.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                        rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                        rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
                        rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(turma) & "'"
                        rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
                        rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
                        rpt.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & _DataInicio.ToShortDateString & " Até " & _DataFim.ToShortDateString & "'"
                        ' Ano_da_Turma is always set to an empty string literal.
                        rpt.DataDefinition.FormulaFields("Ano_da_Turma").Text = "''"

                        rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P006'"
                        rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                        rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                        rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

                        StreamPDF = rpt.ExportToStream(ExportFormatType.PortableDocFormat)

                        If StreamPDF IsNot Nothing Then
                            _ListaPDF.Add(StreamPDF)
                        End If
                    End Using

                End If

            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            ' In Finally, so the task is always marked finished and the completion callback runs
            ' even after an error.
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Sub MostrarPDFGerado()
        ' The send flag of this print is read once and set back, so a later click downloads again.
        Dim send As Boolean = _send
        _send = True
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        ' Reaching this point with no streams means no class had rows, or the class list was
        ' empty.
        If _ListaPDF.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
        Else
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
            If send Then Me.SendFile(_pdf, "Horas_Leccionadas_Docentes.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Leccionadas_Docentes", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        End If
    End Sub

    ''' <summary>
    ''' Builds a single log entry that covers every teacher passed in. It records the NIF field, the
    ''' caller IP, the report name and the current user's entity.
    ''' </summary>
    Private Sub SaveRGPD(ByVal LFKDocentes As List(Of Integer))
        Dim LCampos As List(Of String) = {"NIF"}.ToList()
        Dim Entidade As List(Of MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromDocentes(LFKDocentes)
        Dim LRGPDLogs As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)

        ' The report is identified as the short name, a hyphen, then the long tooltip text.
        Dim NomeRelatorioComNomeBotao As String = Me.NomeReduzidoRelatorio & "-" & Me.NomeExtensoRelatorio
        LRGPDLogs.Add(RGPD_Helper.BuildLog(_IP, NomeRelatorioComNomeBotao, Entidade, LCampos, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession().User)))

        If LRGPDLogs.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LRGPDLogs)
        End If

    End Sub

End Class
