' Two report buttons for vocational-course classes are defined here. P104 asks for months in a
' dialog, then on a background task builds one Crystal Reports document per selected class from
' the table that ImpressoesService.ImprimirMapa104 returns. It exports each document to an Excel,
' PDF or Word stream and, once finished, either sends the result as a file or publishes it on the
' bus. P104's flow runs Print, then the dialog, then Imprime, then AbreProgress, then
' MostraResultado, and the steps share state through the fields Imprime fills. P105 opens a dialog
' whose callback turns the session's module list into a table and publishes a report built from it
' as a PDF.
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports EnsinoBasico.Enumerados
Imports i9.Services.AtividadesExtra
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Reporting
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.EnsinoBasico
Imports PdfSharp
Imports Telerik.Reporting
Imports Relatorios.Profissional
Imports InovarMais.Core
Imports Relatorios.Profissional.P105
Imports Gizmox.WebGUI.Forms

'P104  ==  Mapa de controlo de frequências
'P105 == Cronograma

Public Class P104
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region " CTORS "
    ''' <summary>
    ''' The button text comes from EscolaService using the menu name and the code "P104". The
    ''' tooltip doubles as the long report name returned by NomeExtensoRelatorio.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P104"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P104")

        ButtonToolTip = "Controlo de frequência (formandos)"

        ' A click runs the parameterless Print, so _send keeps its current value, which starts as
        ' True (send as a file).
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region
    ''' <summary>
    ''' Get sets the _send flag
    ''' </summary>
    ''' <param name="send"></param>
    ''' <remarks></remarks>
    Private _send As Boolean = True
    ''' <summary>
    ''' This is the interface entry point. It stores whether the output is sent as a file (True) or
    ''' published on the bus (False), then runs the normal flow. The flag persists for later clicks
    ''' too.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private _pdf As Byte()

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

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
    ''' The dictionary is rebuilt on each read. Every ReportDataNeeded value starts as False, and
    ''' only Turma and Turmas are then marked as needed.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dd As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dd(v) = False
            Next
            dd(ReportDataNeeded.Turma) = True
            dd(ReportDataNeeded.Turmas) = True
            Return dd
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                            NivelEnsino.ENS_PROFISSIONAL
                   }
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub [Print]()
        ' When there is neither a single class nor any class in the multi-selection, a warning is
        ' shown and the month dialog never opens.
        If SessionHelper.GetFromSession.Report.FK_Turma = 0 AndAlso SessionHelper.GetFromSession().Report.Turmas.Count = 0 Then
            MyMsg.W("Não indicou a turma", "Impressões")
            Return
        End If
        ' Keys are negated month numbers listed in school-year order, for example September = -9
        ' and August = -8. GeraMapa matches the chosen months by comparing them with minus the
        ' month number.
        Dim dt As New DataTable
        dt.Columns.Add("PK_Mes", GetType(Integer))
        dt.Columns.Add("Mes", GetType(String))
        dt.AcceptChanges()
        dt.Rows.Add(-9, "Setembro")
        dt.Rows.Add(-10, "Outubro")
        dt.Rows.Add(-11, "Novembro")
        dt.Rows.Add(-12, "Dezembro")
        dt.Rows.Add(-1, "Janeiro")
        dt.Rows.Add(-2, "Fevereiro")
        dt.Rows.Add(-3, "Março")
        dt.Rows.Add(-4, "Abril")
        dt.Rows.Add(-5, "Maio")
        dt.Rows.Add(-6, "Junho")
        dt.Rows.Add(-7, "Julho")
        dt.Rows.Add(-8, "Agosto")

        ' The dialog receives the month table and calls Imprime with the selected month keys and
        ' the output type.
        Dim ed As New EnsinoBasico.JEscolherDadosP104
        ed.DT_Meses = dt
        ed.PodeImprimir = AddressOf Imprime
        ed.PopulateForm()
        ed.ShowDialog()
    End Sub

    Dim _Tipo As DownloadContentType
    Dim _IntervaloDatas As Boolean = False
    Dim _DataInicio As String = ""
    Dim _DataFim As String = ""
    Dim _IDEscola As Integer = 0
    Dim _ValorFormulaTempos As Double = 0
    Dim _AnoLetivo As Integer = 0
    ''' <summary>
    ''' Session and application values are copied into fields here because AbreProgress and GeraMapa
    ''' run later as an async task and read only these fields. The output list and error text are
    ''' reset so that a previous run's streams or errors don't leak into this one.
    ''' </summary>
    Private Sub Imprime(ByVal LMeses As List(Of Integer), ByVal Tipo As DownloadContentType)
        Dim sh = SessionHelper.GetFromSession
        Dim ah = ApplicationHelper.GetFromApplication.Escola
        _IDEscola = ah.ID
        _AnoLetivo = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro
        _ValorFormulaTempos = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo
        _Tipo = Tipo
        _LMeses = LMeses

        _ListaPDF.Clear()
        _ErroBarraProgresso = ""

        _LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable
        _NomeImpressao = UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao)
        _AnoCurricular123 = ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123

        _AnoLectivoTexto = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto

        _LicenciadoNosRelatorios = UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios)
        _NomeEmpresaNosRelatorios = UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios)
        _MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios

        _LPKSTurmas.Clear()
        ' A multi-class selection, or no FK_Turma, uses the Turmas keys. With one or no entry
        ' there and FK_Turma set, FK_Turma is used.
        If sh.Report.Turmas.Count > 1 OrElse sh.Report.FK_Turma = 0 Then
            ' The field's list is replaced, not filled. Examples: Turmas {5,7} with FK_Turma 3
            ' gives [5,7]; Turmas {5} with FK_Turma 3 gives [3]; Turmas {5} with FK_Turma 0 gives
            ' [5].
            _LPKSTurmas = sh.Report.Turmas.Keys.ToList
        Else
            _LPKSTurmas.Add(sh.Report.FK_Turma)
        End If

        ' AbreProgress does the work in the background, and MostraResultado runs once the task is
        ' marked finished.
        Me.StartAsyncTask(AddressOf AbreProgress, AddressOf MostraResultado, 300, "", Nothing)
    End Sub

    Private _ErroBarraProgresso As String = ""
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _NomeImpressao As String = ""
    Private _AnoCurricular123 As Integer = 0
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private ReadOnly _ListaPDF As New List(Of System.IO.Stream)
    Private _LPKSTurmas As New List(Of Integer)

    ''' <summary>
    ''' One report is generated per class, in list order. An exception not caught inside GeraMapa,
    ''' such as one from the data service, stops the loop, so later classes are skipped. Finally
    ''' always marks the task finished, so MostraResultado runs even after a failure.
    ''' </summary>
    Private Sub AbreProgress()
        Try
            For Each pkTurma In _LPKSTurmas
                GeraMapa(_Tipo, pkTurma)
            Next
        Catch ex As Exception
            ' This assignment overwrites any messages GeraMapa had already appended.
            _ErroBarraProgresso = ex.ToString
        Finally
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub
    ''' <summary>
    ''' Any error text is shown and ends the method, so nothing is delivered even when some classes
    ''' produced streams. An empty list means every class returned no rows.
    ''' </summary>
    Private Sub MostraResultado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If
        If _ListaPDF.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor

        ' For Excel or Word, a single stream is sent as is, and several streams are zipped, each
        ' entry named with the given extension. PDF streams are always merged into one document.
        If _send Then
            Select Case _Tipo
                Case DownloadContentType.EXCEL
                    If _ListaPDF.Count = 1 Then
                        Me.SendFile(_ListaPDF(0).ToByteArray(8192), "ControloFrequenciaFormandos.xls", DownloadContentType.EXCEL)
                    Else
                        Me.SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "ControloFrequenciaFormandos.zip")
                    End If

                Case DownloadContentType.PDF
                    Me.SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "ControloFrequenciaFormandos.pdf", DownloadContentType.PDF)
                Case Else
                    If _ListaPDF.Count = 1 Then
                        Me.SendFile(_ListaPDF(0).ToByteArray(8192), "ControloFrequenciaFormandos.doc", DownloadContentType.WORD)
                    Else
                        Me.SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "ControloFrequenciaFormandos.zip")
                    End If
            End Select
        Else
            ' When publishing, Excel and Word output is always zipped, even for a single stream.
            ' PDF output is merged as in the send branch.
            Select Case _Tipo
                Case DownloadContentType.EXCEL
                    Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "ControloFrequenciaFormandos", ".zip"))
                Case DownloadContentType.PDF
                    Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "ControloFrequenciaFormandos", ".pdf", DownloadContentType.PDF))
                Case Else
                    Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "ControloFrequenciaFormandos", ".zip"))
            End Select
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' This holds the negative month keys chosen in the dialog. An empty list means no month
    ''' filter.
    ''' </summary>
    Private _LMeses As New List(Of Integer)
    ''' <summary>
    ''' A 12-entry dictionary is built in September-to-August order. Months that were chosen, or all
    ''' months when there is no filter, get a positive key and the name DaNomeMes returns. Unchosen
    ''' months get a negative key and an empty name. Example: _LMeses [-10,-1] gives keys -9, 10,
    ''' -11, -12, 1, -2 … -8, and LNomeMeses holds only the October and January names, in that
    ''' order.
    ''' </summary>
    Private Sub GeraMapa(ByVal Tipo As DownloadContentType, ByVal IDTurma As Integer)
        Dim tabela As New DataTable
        Dim dicSetembroAgosto As New Dictionary(Of Integer, String)
        Dim LNomeMeses As New List(Of String)

        'Mudar aqui os meses de inicio do relatório
        For f As Integer = 9 To 12
            Dim mes As Integer = f
            Dim nomeDoMes = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(f, True, False)
            If _LMeses.Count > 0 Then
                ' The dialog's keys are negative, so the test looks for minus the month number.
                If _LMeses.Exists(Function(x) x = (-1 * mes)) = False Then
                    mes = -1 * f
                    nomeDoMes = ""
                Else
                    LNomeMeses.Add(nomeDoMes)
                End If
            End If
            dicSetembroAgosto.Add(mes, nomeDoMes)
        Next

        For f As Integer = 1 To 8
            Dim mes As Integer = f
            Dim nomeDoMes = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(f, True, False)
            If _LMeses.Count > 0 Then
                If _LMeses.Exists(Function(x) x = (-1 * mes)) = False Then
                    mes = -1 * f
                    nomeDoMes = ""
                Else
                    LNomeMeses.Add(nomeDoMes)
                End If
            End If
            dicSetembroAgosto.Add(mes, nomeDoMes)
        Next

        ' A class with no rows adds no stream and no error, so it is silently left out of the
        ' output.
        tabela = ServicoImpressoes.ImprimirMapa104(IDTurma, Me._AnoLetivo, dicSetembroAgosto, _ValorFormulaTempos)
        If tabela.Rows.Count = 0 Then
            Exit Sub
        End If
        Try
            Using r As New InovarProfissionalDAL.Reporting.P104_ControloFrequencia_Formandos
                ' The main table gets the map data, and the first table of each of the two
                ' subreports gets the logo table.
                r.Database.Tables(0).SetDataSource(tabela)

                r.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                r.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                ' Formula text is set as a quoted string literal, so each value is wrapped in
                ' single quotes.
                r.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & _NomeImpressao & "'"
                r.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(ServicoCurso.DaNomeCursoPelaTurma(IDTurma)) & "'"
                r.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"

                r.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServicoTurma.DaNomeDaTurma(IDTurma, _AnoCurricular123)) & "'"
                r.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"

                For f As Integer = 1 To 12
                    ' The monthly day and period totals for months 1 to 12 are read only from the
                    ' first row, from columns TDias1..TDias12 and TTempos1..TTempos12.
                    r.DataDefinition.FormulaFields("Dias" & f).Text = "'" & CStr(tabela.Rows(0).Item("TDias" & f)) & "'"
                    r.DataDefinition.FormulaFields("Tempos" & f).Text = "'" & CStr(tabela.Rows(0).Item("TTempos" & f)) & "'"
                Next

                r.DataDefinition.FormulaFields("TDias").Text = "'" & CStr(tabela.Rows(0).Item("TTDias")) & "'"
                r.DataDefinition.FormulaFields("THoras").Text = "'" & CStr(tabela.Rows(0).Item("TTHoras")) & "'"

                ' Concatenating a Boolean with "" gives "True" or "False", which the formula reads
                ' as a boolean rather than as a quoted string.
                r.DataDefinition.FormulaFields("RelatorioExcel").Text = (Tipo = DownloadContentType.EXCEL) & ""

                ' The filter caption is set only when months were filtered; otherwise the formula
                ' keeps the text defined in the report.
                If LNomeMeses.Count > 0 Then
                    r.DataDefinition.FormulaFields("FiltroMeses").Text = "'" & String.Join(" / ", LNomeMeses) & "'"
                End If


                r.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'" & "Mod. P104" & "'"

                r.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & _LicenciadoNosRelatorios & "'"
                r.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
                r.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

                ' Excel and PDF map to their export formats, and any other type exports as Word.
                ' The stream joins the shared list in the same order as the classes.
                Select Case Tipo
                    Case DownloadContentType.EXCEL
                        _ListaPDF.Add(r.ExportToStream(ExportFormatType.Excel))
                    Case DownloadContentType.PDF
                        _ListaPDF.Add(r.ExportToStream(ExportFormatType.PortableDocFormat))
                    Case Else
                        _ListaPDF.Add(r.ExportToStream(ExportFormatType.WordForWindows))
                End Select
            End Using
        Catch ex As Exception
            ' The error is appended rather than assigned, so failures from several classes
            ' accumulate. Any text here makes MostraResultado discard the whole batch.
            _ErroBarraProgresso &= ex.ToString & vbNewLine
        End Try
    End Sub


End Class


Public Class P105
    Inherits ButtonReport_Profissional_Telerik

    Implements IAmReportButton

#Region " CTORS "
    ''' <summary>
    ''' Built the same way as P104's constructor, using the code "P105" and the long name
    ''' "Cronograma".
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P105"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P105")

        ButtonToolTip = "Cronograma"

        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region
    ''' <summary>
    ''' Get sets the _send flag
    ''' </summary>
    ''' <param name="send"></param>
    ''' <remarks></remarks>
    Private _send As Boolean = True
    ''' <summary>
    ''' This stores the send-or-publish flag used by PublishWithFileName, then runs the dialog flow.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private _pdf As Byte()

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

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
    ''' The dialog calls GeraMapa with a flag that is passed straight to the report constructor.
    ''' </summary>
    Private Sub [Print]()
        Dim c As New EnsinoBasico.JEscolherDadosP105
        c.PopulateForm()
        c.PodeImprimir = AddressOf GeraMapa
        c.ShowDialog()
    End Sub

    ''' <summary>
    ''' Checks run in order: first the class, then the discipline name and module list, then the
    ''' teacher name. Each failure shows its own warning and stops before any report is built.
    ''' </summary>
    Private Sub GeraMapa(ByVal MostraAulasCriar As Boolean)
        Dim sh = SessionHelper.GetFromSession
        Dim ah = ApplicationHelper.GetFromApplication
        Dim IDTurma = sh.Report.FK_Turma
        Dim ListaModulo = sh.ReportProfissional.Reporting_Cronograma_ListaModulos
        If IDTurma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma, "Impressões")
        Else
            Dim NDocente = sh.ReportProfissional.Reporting_Cronograma_Nome_Docente
            Dim NDisciplina = sh.ReportProfissional.Reporting_Cronograma_Nome_Disciplina
            If Trim(NDisciplina) = "" OrElse ListaModulo Is Nothing Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouADisciplina, "Impressões")
            Else
                If Trim(NDocente) = "" Then
                    MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente, "Impressões")
                Else
                    Dim dtc = DaDTBase()
                    For Each m In ListaModulo
                        ' The value stays "--" unless the module has periods beyond its end date.
                        ' Example: _TemMaisTemposAposDataFim True with
                        ' _QuantosTemposFaltamAposDataFim 4 gives "4".
                        Dim AulasCriar = "--"
                        If m._TemMaisTemposAposDataFim Then
                            AulasCriar = m._QuantosTemposFaltamAposDataFim
                        End If
                        ' Values are added by position, so they must follow DaDTBase's column
                        ' order. The last two columns, Disciplina and Docente, are left empty here
                        ' because those names reach the report through the Construtor instead.
                        dtc.Rows.Add(
                                         m.Numero_Ordem,
                                         m.Nome_Modulo,
                                         m.Tempos_Curriculares,
                                         m.Tempos_Leccionados,
                                         m.Tempos_Faltam,
                                         m.Data_Inicio,
                                         m.Data_Conclusao,
                                         AulasCriar,
                                         "",
                                         ""
                                     )
                    Next
                    dtc.AcceptChanges()
                    Dim c As New Relatorios.Profissional.P105.Construtor
                    c.NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
                    c.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(IDTurma)

                    c.NomeTurma = ServicoTurma.DaNomeDaTurma(IDTurma, ah.Config_profissional.AnoCurricular123)
                    c.AnoLetivo = sh.AnoLectivoProfissional.AnoLectivoTexto
                    ' Line breaks are removed from the teacher name before FazTexto is applied.
                    c.Docente = UtilsProfissional.FazTexto(Replace(NDocente, vbNewLine, ""))
                    c.Disciplina = UtilsProfissional.FazTexto(NDisciplina)
                    ' The configuration switches the column legends between hours and periods.
                    ' vbNewLine splits each legend into two lines.
                    If ah.Config_profissional.SumariosPorHoraInicioFim Then
                        c.LegendaTemposCurriculares = "HORAS" & vbNewLine & "CURRICULARES"
                        c.LegendaTemposDados = "HORAS" & vbNewLine & "DADAS"
                        c.LegendaTemposFaltam = "HORAS" & vbNewLine & "FALTAM"
                    Else
                        c.LegendaTemposCurriculares = "TEMPOS" & vbNewLine & "CURRICULARES"
                        c.LegendaTemposDados = "TEMPOS" & vbNewLine & "DADOS"
                        c.LegendaTemposFaltam = "TEMPOS" & vbNewLine & "FALTAM"
                    End If
                    c.NomeMod = "Mod. P105"
                    Dim r As New Relatorios.Profissional.P105(c, MostraAulasCriar)

                    r.AddSource(dtc)
                    r.SetToReport()

                    ' The result is kept for the PDF property. When validation stops the method,
                    ' _pdf keeps whatever value it had before.
                    _pdf = Me.PublishWithFileName(r, _send, DownloadContentType.PDF, ".pdf", "Cronograma")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every ReportDataNeeded value is False, so this report declares no needed data.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dd As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dd(v) = False
            Next
            Return dd
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                            NivelEnsino.ENS_PROFISSIONAL
                   }
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' This builds ten string columns. GeraMapa fills rows by position, so changing the column
    ''' order here changes which value lands in which column. It is Shared and Protected Friend, so
    ''' it can be called elsewhere in the assembly without an instance.
    ''' </summary>
    Protected Friend Shared Function DaDTBase() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("NumOrdem", GetType(String))
        dt.Columns.Add("Modulo", GetType(String))
        dt.Columns.Add("TemposCurriculares", GetType(String))
        dt.Columns.Add("TemposDados", GetType(String))
        dt.Columns.Add("TemposFalta", GetType(String))
        dt.Columns.Add("DataInicio", GetType(String))
        dt.Columns.Add("DataFim", GetType(String))
        dt.Columns.Add("AulasCriar", GetType(String))
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Docente", GetType(String))

        dt.AcceptChanges()
        Return dt
    End Function
End Class
