' Two report buttons for professional courses build PDF lists of lecture hours over a chosen date
' range. P006b makes one report per class in the current school year, and P006c makes one per
' course, covering all three of its yearly classes. A click runs the private Print, which opens a
' date dialog. The dialog's PodeImprimir event calls CheckImpressao, which copies school,
' configuration and session values into fields, builds the list of classes and starts an async
' task. GeraMapa fills one Crystal report per entry, exports each to a PDF stream and, when tax
' numbers are printed, logs that access for RGPD. When the task finishes, MostrarPDFGerado shows
' an error or empty-result message, or merges the streams and then downloads or publishes them.
Imports InovarProfissionalDAL
Imports InovarServices
Imports InovarMais.Core.Extensions.Data
Imports MembershipRolesProfiles.RGPD

''' <summary>
''' CheckImpressao writes the fields of this button, and the async task reads them later, so they
''' always hold the state of the latest print.
''' </summary>
Public Class P006b
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' True means the merged PDF is downloaded and False means it is published on the bus; the
    ''' public Print(send) sets it and MostrarPDFGerado consumes it.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the merged PDF of the last print that produced pages; it is Nothing until then and
    ''' keeps its old bytes when a later print ends in an error or with no rows.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


#Region "Propriedades"

    ''' <summary>
    ''' These services are called from GeraMapa while the async task runs.
    ''' </summary>
    Private ServicoImpressoes As New DAL.ImpressoesService()
    Private ServicoCurso As New DAL.CursoService()
    Private ServicoTurma As New DAL.TurmaService()

    Private _LogotiposRelatoriosDataTable As New DataTable

    ''' <summary>
    ''' CheckImpressao copies application and session values into these fields, so GeraMapa works
    ''' from that snapshot.
    ''' </summary>
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = True
    Private _IDEscola As Integer = 0

    ''' <summary>
    ''' Holds the class ids to print; it is rebuilt on each CheckImpressao, and each id that yields
    ''' rows adds one PDF.
    ''' </summary>
    Private _LTurmas As New List(Of Integer)

    Private _DataInicio As Date
    Private _DataFim As Date

    ''' <summary>
    ''' Holds the result of GetValorFormulaParaMinutosTempoLectivo, which is passed unchanged to
    ''' ImprimirMapa006b.
    ''' </summary>
    Private _ValorFormulaMinutosTempos As Double = 0

    ''' <summary>
    ''' Holds the exported streams in class order; it is cleared at the start of each print and
    ''' merged into _pdf by MostrarPDFGerado.
    ''' </summary>
    Private _ListaPDF As New List(Of System.IO.Stream)

    Private _AnoCurricular123 As Boolean = False
    Private _ImprimirNIF As Boolean = False

    ''' <summary>
    ''' The caller IP is captured in CheckImpressao and recorded in every RGPD log of the print.
    ''' </summary>
    Private _IP As String = ""

#End Region

#Region "Construtor"

    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P006b"
        ' DevolveNomeRelatorioComCertificado gives the displayed name from the menu name and code,
        ' while the tooltip is fixed; the two together form the report name used in RGPD logs.
        ButtonText = (New DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P006b")
        ButtonToolTip = "Relação de Horas Lecionadas (FCT)"
        ' A button click runs the private Print without touching _send, which is True unless a
        ' Print(False) is in progress.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Callers that want the PDF published instead of downloaded use Print(False), which sets the
    ''' flag and then runs the same dialog flow as a click.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

#End Region

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property


    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so the host supplies no extra data; the report
    ''' takes its input from its own dialog and the session.
    ''' </summary>
    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retur As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each dado As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                retur.Item(dado) = False
            Next
            Return retur
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Nothing is printed here; the work starts only when the dialog raises PodeImprimir.
    ''' </summary>
    Private Sub Print()

        Dim User = SessionHelper.GetFromSession.User
        ' E_GALMELIO users get no dialog and no report.
        If User.E_INOVAR Then Exit Sub

        Dim SH = SessionHelper.GetFromSession

        Dim f As New JEscolherDadosP006
        ' The bounds are the current school year: with AnoLectivoInteiro 2023 the strings built
        ' are 01-09-2023 and 31-08-2024.
        f.Data_Minima = Utils.CDateMinha("01-09-" & SH.AnoLectivoProfissional.AnoLectivoInteiro)
        f.Data_Maxima = Utils.CDateMinha("31-08-" & (SH.AnoLectivoProfissional.AnoLectivoInteiro + 1))
        AddHandler f.PodeImprimir, AddressOf CheckImpressao
        ' Today's date is passed as the dialog's initial date, together with the label for the
        ' all-classes option.
        f.PopulateForm(Now.Date, "Imprimir todas as Turmas", True, False)
        f.ShowDialog()

    End Sub

    ''' <summary>
    ''' DataDe and DataAte become the report range, TodasTurmas chooses between every class of the
    ''' school year and the class picked in the session, and ImpNIF turns on tax-number columns and
    ''' RGPD logging.
    ''' </summary>
    Private Sub CheckImpressao(ByVal DataDe As Date, ByVal DataAte As Date, ByVal TodasTurmas As Boolean, ByVal ImpNIF As Boolean, ByVal ImprimirFCT As Boolean)

        Dim AH = ApplicationHelper.GetFromApplication
        Dim SH = SessionHelper.GetFromSession

        _LogotiposRelatoriosDataTable = AH.Escola_Profissional.LogotiposRelatoriosDataTable

        _EscolaNomeEscolaImpressao = AH.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = SH.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = AH.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = AH.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = AH.Config_profissional.MostraLicencaNosRelatorios
        _IDEscola = AH.Escola.ID
        _ValorFormulaMinutosTempos = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()

        _DataInicio = DataDe
        _DataFim = DataAte

        ' Both lists are cleared so a second print from the same button repeats neither the
        ' classes nor the pages of the first.
        _LTurmas.Clear()
        _ListaPDF.Clear()

        _AnoCurricular123 = AH.Config_profissional.AnoCurricular123
        _ImprimirNIF = ImpNIF

        _IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        If TodasTurmas Then

            For Each RTurma In ServicoCurso.PreencheCursosDisponiveis(SH.AnoLectivoProfissional.AnoLectivoInteiro,
                                                                      _IDEscola,
                                                                      DALDTOs.DTOCursosOferecidos.ShowEnum.Turma,
                                                                      AH.Config_profissional.AnoCurricular123)
                ' Select Case True takes the first yearly slot whose text equals the current
                ' school year, so each course adds at most one class, and a course with no
                ' matching slot adds none. For example, if only Ano2Texto matches, PK_Turma2 is
                ' added.
                Select Case True
                    Case RTurma.Ano1Texto = SH.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(RTurma.PK_Turma1)
                    Case RTurma.Ano2Texto = SH.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(RTurma.PK_Turma2)
                    Case RTurma.Ano3Texto = SH.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(RTurma.PK_Turma3)
                End Select
            Next

        Else
            ' The same rule applies to the session's selected course: only its class in the
            ' current school year is printed, and if no slot matches the print ends in the
            ' no-records warning.
            Select Case True
                Case SH.ReportProfissional.Cursos_AnoLectivo1 = SH.AnoLectivoProfissional.AnoLectivoTexto
                    _LTurmas.Add(SH.ReportProfissional.Cursos_IDTurma1)

                Case SH.ReportProfissional.Cursos_AnoLectivo2 = SH.AnoLectivoProfissional.AnoLectivoTexto
                    _LTurmas.Add(SH.ReportProfissional.Cursos_IDTurma2)

                Case SH.ReportProfissional.Cursos_AnoLectivo3 = SH.AnoLectivoProfissional.AnoLectivoTexto
                    _LTurmas.Add(SH.ReportProfissional.Cursos_IDTurma3)
            End Select
        End If

        ' GeraMapa runs as the task, and MostrarPDFGerado runs after GeraMapa signals the end
        ' through SetAsyncTaskAsFinished.
        StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub

    ''' <summary>
    ''' Holds the exception text from GeraMapa; any non-blank value makes the whole print count as
    ''' failed.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Builds one PDF per class in list order. Any exception stops the loop, and pages already
    ''' exported stay in _ListaPDF but are not delivered, because MostrarPDFGerado checks the error
    ''' first.
    ''' </summary>
    Private Sub GeraMapa()

        _ErroBarraProgresso = ""

        Try

            For i = 0 To _LTurmas.Count - 1

                Dim TurmaExaminar As Integer = _LTurmas(i)
                Dim TabelaDados As New DataTable

                Dim PDF As System.IO.Stream = Nothing
                Dim NTurma As String = ServicoTurma.DaNomeDaTurma(TurmaExaminar, _AnoCurricular123)

                ' The time of day is dropped from both bounds before the query.
                TabelaDados = ServicoImpressoes.ImprimirMapa006b(TurmaExaminar, _DataInicio.Date, _DataFim.Date, _ValorFormulaMinutosTempos, _ImprimirNIF)

                ' A class with no rows adds no page and writes no RGPD log.
                If TabelaDados.Rows.Count = 0 Then
                    Continue For
                End If

                ' Tax-number access is logged only when the numbers will be printed: one log per
                ' class, listing each distinct teacher id in its rows.
                If _ImprimirNIF Then
                    Dim LFKDocentes = TabelaDados.Distinct("IDProfessor").ToList()
                    SaveRGPD(LFKDocentes)
                End If

                Dim NCurso As String = ServicoCurso.DaNomeCursoPelaTurma(TurmaExaminar)

                ' Using disposes the report after export, while the exported stream stays in
                ' _ListaPDF.
                Using Relatorio As New P06_Relacao_Horas_Leccionadas_FCT


                    ' The main table takes the class rows, and both subreports take the logo
                    ' table; subreport 0 then gets the school, course and course-year fields and
                    ' subreport 1 the model code and licence fields.
                    Relatorio.Database.Tables(0).SetDataSource(TabelaDados)
                    Relatorio.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    Relatorio.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                    ' Formula texts are wrapped in single quotes so the report reads them as
                    ' string literals; names go through FazTexto first, while the school-year text
                    ' and dates are inserted as they are.
                    Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                    Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NCurso) & "'"
                    Relatorio.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(TurmaExaminar) & "'"
                    Relatorio.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NTurma) & "'"
                    Relatorio.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
                    ' ToShortDateString follows the current culture, so under a day-first culture
                    ' the text reads like 'De 01/09/2023 Até 31/08/2024'.
                    Relatorio.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & _DataInicio.ToShortDateString & " Até " & _DataFim.ToShortDateString & "'"
                    Relatorio.DataDefinition.FormulaFields("Ano_da_Turma").Text = "''"


                    Relatorio.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P006b'"
                    Relatorio.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                    Relatorio.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                    ' Joining a Boolean with an empty string gives the text True or False, which
                    ' the formula reads as a Boolean literal.
                    Relatorio.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

                    PDF = Relatorio.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)

                    ' An export that returns Nothing adds no page.
                    If Not PDF Is Nothing Then
                        _ListaPDF.Add(PDF)
                    End If

                End Using
            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' With no error and at least one stream, the streams are merged into _pdf; otherwise a message
    ''' is shown and _pdf keeps its previous value.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        ' The send flag of this print is read once and set back, so a later click downloads again.
        Dim send As Boolean = _send
        _send = True

        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If
        If _ListaPDF.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' Pages are merged in the order of _ListaPDF, which follows _LTurmas.
        _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
        ' When send is True the file is downloaded as Horas_Leccionadas_FCT.pdf; otherwise an
        ' ImprimeRelatorio message with the session id and the same bytes is published.
        If send Then Me.SendFile(_pdf, "Horas_Leccionadas_FCT.pdf", InovarMais.Core.Shared.DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Leccionadas_FCT", ".pdf", InovarMais.Core.Shared.DownloadContentType.Pdf))
    End Sub

#Region "RGPD"

    ''' <summary>
    ''' Records that the NIF column of the given teachers was shown: their ids become entities, and
    ''' one log is saved with the caller IP, the report name, those entities and the current user.
    ''' </summary>
    Private Sub SaveRGPD(LFKDocentes As List(Of Integer))
        Dim ListaColunas As List(Of String) = {"NIF"}.ToList

        Dim ListaEntidades = InovarServices.RGPD_Helper.GetEntidadeFromDocentes(LFKDocentes)

        Dim ListaLogs As New List(Of RGPD_Log)
        ' The report name is ButtonText and the tooltip joined by a hyphen.
        Dim NomeRelatorio As String = String.Concat(NomeReduzidoRelatorio, "-", NomeExtensoRelatorio)

        ListaLogs.Add(RGPD_Helper.BuildLog(_IP, NomeRelatorio, ListaEntidades, ListaColunas, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))
        If ListaLogs.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(ListaLogs)
        End If

    End Sub

#End Region

End Class

''' <summary>
''' Follows the same flow as P006b, but each entry is a whole course: the three class ids of a
''' course go into one query and one PDF, over a date range that can span all three years.
''' </summary>
Public Class P006c
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis


    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#Region "Propriedades"


    Private ServicoImpressoes As New DAL.ImpressoesService()
    Private ServicoCurso As New DAL.CursoService()
    Private ServicoTurma As New DAL.TurmaService()

    Private _LogotiposRelatoriosDataTable As New DataTable

    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = True
    Private _IDEscola As Integer = 0

    ''' <summary>
    ''' Each tuple holds a course's class ids for years 1, 2 and 3 in that order; Item1 also
    ''' supplies the course name and years.
    ''' </summary>
    Private _LTurmas As New List(Of Tuple(Of Integer, Integer, Integer))

    Private _DataInicio As Date
    Private _DataFim As Date

    Private _ValorFormulaMinutosTempos As Double = 0

    Private _ListaPDF As New List(Of System.IO.Stream)

    Private _ImprimirNIF As Boolean = False

    Private _IP As String = ""

    ''' <summary>
    ''' This setting chooses both the query flag and the report layout used in GeraMapa.
    ''' </summary>
    Private _SumariosPorHoraInicioFim As Boolean = False
    ''' <summary>
    ''' Passed unchanged to ImprimirMapa006c.
    ''' </summary>
    Private _CodigoEscolaMISI As String = ""
#End Region

#Region "Construtor"

    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P006c"
        ButtonText = (New DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P006c")
        ButtonToolTip = "Relação de Horas Lecionadas (Curso)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

#End Region

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property


    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retur As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each dado As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                retur.Item(dado) = False
            Next
            Return retur
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property


    Private Sub Print()

        Dim User = SessionHelper.GetFromSession.User
        ' Users with E_INOVAR set leave before any dialog opens.
        If User.E_INOVAR Then Exit Sub

        Dim SH = SessionHelper.GetFromSession

        Dim f As New JEscolherDadosP006
        ' The bounds span the selected course: Mid takes the first four characters of the year
        ' texts, so with Cursos_AnoLectivo1 '2021/2022' and Cursos_AnoLectivo3 '2023/2024' the
        ' range is 01-09-2021 to 31-08-2024.
        f.Data_Minima = Utils.CDateMinha("01-09-" & Mid(SH.ReportProfissional.Cursos_AnoLectivo1, 1, 4))
        f.Data_Maxima = Utils.CDateMinha("31-08-" & (CInt(Mid(SH.ReportProfissional.Cursos_AnoLectivo3, 1, 4)) + 1))
        ' The dialog starts at the course's first day rather than today.
        f.PopulateForm(Utils.CDateMinha("01-09-" & Mid(SH.ReportProfissional.Cursos_AnoLectivo1, 1, 4)), "Imprimir todas as Turmas", True, False)
        AddHandler f.PodeImprimir, AddressOf CheckImpressao
        f.ShowDialog()

    End Sub

    ''' <summary>
    ''' Takes the same snapshot as P006b, plus the timed-summaries setting and the MISI code.
    ''' </summary>
    Private Sub CheckImpressao(ByVal DataDe As Date, ByVal DataAte As Date, ByVal TodasTurmas As Boolean, ByVal ImpNIF As Boolean, ByVal ImprimirFCT As Boolean)

        Dim AH = ApplicationHelper.GetFromApplication
        Dim SH = SessionHelper.GetFromSession

        _LogotiposRelatoriosDataTable = AH.Escola_Profissional.LogotiposRelatoriosDataTable

        _EscolaNomeEscolaImpressao = AH.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = SH.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = AH.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = AH.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = AH.Config_profissional.MostraLicencaNosRelatorios
        _IDEscola = AH.Escola.ID
        _ValorFormulaMinutosTempos = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()

        _DataInicio = DataDe
        _DataFim = DataAte

        _LTurmas.Clear()
        _ListaPDF.Clear()

        _ImprimirNIF = ImpNIF

        _IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        _SumariosPorHoraInicioFim = AH.Config_profissional.SumariosPorHoraInicioFim
        _CodigoEscolaMISI = AH.Escola_Profissional.CodigoMISI

        If TodasTurmas Then

            ' Every course of the school year is added with all three class ids, with no check of
            ' which year is current.
            For Each RTurma In ServicoCurso.PreencheCursosDisponiveis(SH.AnoLectivoProfissional.AnoLectivoInteiro, _IDEscola, DALDTOs.DTOCursosOferecidos.ShowEnum.Turma, AH.Config_profissional.AnoCurricular123)
                _LTurmas.Add(Tuple.Create(RTurma.PK_Turma1, RTurma.PK_Turma2, RTurma.PK_Turma3))
            Next

        Else

            ' Adds only the course selected in the session.
            _LTurmas.Add(Tuple.Create(SH.ReportProfissional.Cursos_IDTurma1, SH.ReportProfissional.Cursos_IDTurma2, SH.ReportProfissional.Cursos_IDTurma3))

        End If

        StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)

    End Sub

    Private _ErroBarraProgresso As String = ""

    Private Sub GeraMapa()

        _ErroBarraProgresso = ""

        Try
            For i = 0 To _LTurmas.Count - 1

                Dim Tabela As New DataTable
                ' All three ids go into one query, so a course's yearly classes share one report.
                Dim LTURMAS As New List(Of Integer)
                Dim PDF As System.IO.Stream = Nothing

                LTURMAS.Add(_LTurmas(i).Item1)
                LTURMAS.Add(_LTurmas(i).Item2)
                LTURMAS.Add(_LTurmas(i).Item3)

                Tabela = ServicoImpressoes.ImprimirMapa006c(LTURMAS, _DataInicio.Date, _DataFim.Date, _ImprimirNIF, _SumariosPorHoraInicioFim, _CodigoEscolaMISI)

                If Tabela.Rows.Count = 0 Then
                    Continue For
                End If

                If _ImprimirNIF Then
                    Dim LFKDocentes = Tabela.Distinct("IDProfessor").ToList()
                    SaveRGPD(LFKDocentes)
                End If

                ' The course name and start and end years come from the year-1 class.
                Dim IDTurma As Integer = _LTurmas(i).Item1
                Dim NCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

                Dim Relatorio As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

                ' When _SumariosPorHoraInicioFim is False P06_Relacao_Horas_Leccionadas_Docentes
                ' is used, otherwise P06_RelacaoHorasLeccionadasDocentesSemTempo; both are filled
                ' the same way below.
                If Not _SumariosPorHoraInicioFim Then
                    Relatorio = New P06_Relacao_Horas_Leccionadas_Docentes
                Else
                    Relatorio = New P06_RelacaoHorasLeccionadasDocentesSemTempo
                End If

                ' Using on the chosen report disposes it after export.
                Using Relatorio

                    Relatorio.Database.Tables(0).SetDataSource(Tabela)
                    Relatorio.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    Relatorio.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                    Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                    Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NCurso) & "'"
                    Relatorio.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"
                    ' The class and school-year fields stay blank because one report covers
                    ' several classes and years.
                    Relatorio.DataDefinition.FormulaFields("NomeTurma").Text = "''"
                    Relatorio.DataDefinition.FormulaFields("AnoLectivo").Text = "''"
                    Relatorio.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & _DataInicio.ToShortDateString & " Até " & _DataFim.ToShortDateString & "'"
                    Relatorio.DataDefinition.FormulaFields("Ano_da_Turma").Text = "''"

                    Relatorio.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P006c'"
                    Relatorio.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                    Relatorio.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                    Relatorio.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

                    PDF = Relatorio.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)

                    If Not PDF Is Nothing Then
                        _ListaPDF.Add(PDF)
                    End If

                End Using
            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Delivers the result the same way as P006b, under the name Horas_Leccionadas_Curso.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        ' The send flag of this print is read once and set back, so a later click downloads again.
        Dim send As Boolean = _send
        _send = True
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If
        If _ListaPDF.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
        If send Then Me.SendFile(_pdf, "Horas_Leccionadas_Curso.pdf", InovarMais.Core.Shared.DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Leccionadas_Curso", ".pdf", InovarMais.Core.Shared.DownloadContentType.Pdf))
    End Sub

#Region "RGPD"

    ''' <summary>
    ''' Writes the same RGPD record as P006b, called once for each course that has rows when NIF
    ''' printing is on.
    ''' </summary>
    Private Sub SaveRGPD(LFKDocentes As List(Of Integer))
        Dim ListaColunas As List(Of String) = {"NIF"}.ToList

        Dim ListaEntidades = InovarServices.RGPD_Helper.GetEntidadeFromDocentes(LFKDocentes)

        Dim ListaLogs As New List(Of RGPD_Log)
        Dim NomeRelatorio As String = String.Concat(NomeReduzidoRelatorio, "-", NomeExtensoRelatorio)

        ListaLogs.Add(RGPD_Helper.BuildLog(_IP, NomeRelatorio, ListaEntidades, ListaColunas, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))
        If ListaLogs.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(ListaLogs)
        End If

    End Sub

#End Region

End Class
