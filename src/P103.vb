' Builds the annual trainer attendance-control report (P103) for one or more classes, then either
' downloads it or publishes it on the bus. Print(send) records the delivery mode, and Print()
' opens JEscolherDadosP103, whose PodeImprimir callback is Imprime. Imprime copies application and
' session settings into fields, picks the class keys and starts an async task. In that task
' AbreProgress runs GeraMapa once per class, each run adding one exported stream to _ListaPDF, and
' MostraResultado then delivers the collected streams. The steps share state only through these
' fields, so Imprime must fill them before the task starts.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions

Public Class P103
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P103"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P103")
        ButtonToolTip = "Controlo de frequência (formadores) anual"
        Me.SetActionToPrintClick(Sub() Print(True))
    End Sub
    ''' <summary>
    ''' Read only in MostraResultado, after the async task ends, to choose between SendFile and
    ''' Bus.Publish.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        ' True downloads the file. False publishes it on the bus for printing. A click passes
        ' True, so it downloads even after an earlier Print(False).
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

    ''' <summary>
    ''' Builds a new dictionary on every read, so callers can change it without affecting later
    ''' reads.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim x As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every enum member gets a False entry first, so a lookup of any key finds a value;
            ' only Turma and Turmas are then switched on.
            For Each value As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                x(value) = False
            Next
            x(ReportDataNeeded.Turma) = True
            x(ReportDataNeeded.Turmas) = True
            Return x
        End Get
    End Property

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' CET is the only teaching level listed for this report.
            Return {InovarServices.EnsinoBasico.NivelEnsino.CET}
        End Get
    End Property

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' Holds one exported stream per class that returned rows, in the order of _LPKSTurmas. Despite
    ''' the name it also holds Excel or Word output.
    ''' </summary>
    Private _ListaPDF As New System.Collections.Generic.List(Of System.IO.Stream)
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _NomeImpressao As String = ""
    Private _AnoCurricular123 As Integer = 0
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    ''' <summary>
    ''' Filled with exception text during generation. Any non-blank value makes MostraResultado show
    ''' the error instead of delivering files.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Private _LPKSTurmas As New List(Of Integer)

    Private _Tipo As InovarMais.Core.Shared.DownloadContentType
    Private _IntervaloDatas As Boolean = False
    Private _DataInicio As String = ""
    Private _DataFim As String = ""
    Dim _IDEscola As Integer = 0
    Dim _ValorFormulaTempos As Double = 0
    Dim _AnoLetivo As Integer = 0
    Dim _SumariosInicioFim As Boolean = False

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        ' With FK_Turma at 0 and Turmas empty there is no class to report, so the user is warned
        ' and the dialog never opens.
        If SessionHelper.GetFromSession.Report.FK_Turma = 0 AndAlso SessionHelper.GetFromSession.Report.Turmas.Count = 0 Then MyMsg.W("Não indicou a turma", "Impressões") : Exit Sub

        Dim P As New JEscolherDadosP103
        P.PopulateForm()
        ' Imprime runs only if the dialog invokes this delegate; closing the dialog without it
        ' produces nothing.
        P.PodeImprimir = AddressOf Imprime
        P.ShowDialog()
    End Sub
    Private Sub Imprime(Tipo As InovarMais.Core.Shared.DownloadContentType, IntervaloDatas As Boolean, DataInicio As String, DataFim As String)

        Dim SessaoCurrente As SessionHelper = SessionHelper.GetFromSession

        ' School, year and time-formula values are read here, before the task starts, and reach
        ' GeraMapa through fields.
        _IDEscola = ApplicationHelper.GetFromApplication.Escola.ID
        _AnoLetivo = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro
        _ValorFormulaTempos = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo

        _Tipo = Tipo
        _IntervaloDatas = IntervaloDatas
        _DataInicio = DataInicio
        _DataFim = DataFim

        ' Clearing the list and the error text keeps results and errors from a previous run out of
        ' this one.
        _ListaPDF.Clear()
        _ErroBarraProgresso = ""
        _LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable
        _NomeImpressao = UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao)
        _AnoCurricular123 = CInt(ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123)
        _AnoLectivoTexto = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios)
        _NomeEmpresaNosRelatorios = UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios)
        _MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios
        _SumariosInicioFim = ApplicationHelper.GetFromApplication.Config_profissional.SumariosPorHoraInicioFim

        'Preparoação para várias turmas/cursos diferentes
        _LPKSTurmas.Clear()
        ' With one class or none in Turmas and FK_Turma set, only FK_Turma is reported; the keys
        ' of Turmas are used when more than one class is selected or FK_Turma is not set.
        If SessaoCurrente.Report.Turmas.Count > 1 OrElse SessaoCurrente.Report.FK_Turma = 0 Then
            ' Replaces the list with the dictionary's keys. For example, Turmas {12, 15} with
            ' FK_Turma 12 reports both classes, Turmas {12} with FK_Turma 12 reports 12 once, and
            ' Turmas {12} with FK_Turma 0 reports 12.
            _LPKSTurmas = SessaoCurrente.Report.Turmas.Keys.ToList
        Else
            _LPKSTurmas.Add(SessaoCurrente.Report.FK_Turma)
        End If

        ' AbreProgress does the generation and signals the end through SetAsyncTaskAsFinished;
        ' MostraResultado reads the fields it filled.
        StartAsyncTask(New System.Action(AddressOf AbreProgress), New System.Action(AddressOf MostraResultado), 300)
    End Sub
    Private Sub AbreProgress()
        Try
            ' An exception that escapes GeraMapa, such as one from the data query, stops the
            ' remaining classes. Exceptions raised while building a report are caught inside
            ' GeraMapa.
            For Each TurmaAtual As Integer In _LPKSTurmas
                GeraMapa(_Tipo, TurmaAtual, _IDEscola, _AnoLetivo, _IntervaloDatas, _DataInicio, _DataFim, _ValorFormulaTempos)
            Next
        Catch ex As Exception
            ' Plain assignment overwrites any per-class errors that GeraMapa had already appended.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' In Finally so the task is marked finished even after an exception.
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Sub MostraResultado()
        ' Any recorded error suppresses delivery entirely, even if some classes exported
        ' successfully.
        If Trim(_ErroBarraProgresso) <> "" Then MyMsg.Print(_ErroBarraProgresso) : Exit Sub

        ' An empty list means every class returned zero rows or failed before export, so only a
        ' warning is shown.
        If _ListaPDF.Count = 0 Then Me.Cursor = Cursors.Default : MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir) : Exit Sub

        Me.Cursor = Cursors.WaitCursor

        If _send = True Then
            Select Case _Tipo
                Case InovarMais.Core.Shared.DownloadContentType.xls
                    ' A single Excel stream is sent as is. Two or more are zipped, with ".xls"
                    ' given as the extension for the entries.
                    If _ListaPDF.Count = 1 Then
                        Me.SendFile(_ListaPDF(0).ToByteArray, "FrequenciaFormadoresAnual.xls", InovarMais.Core.Shared.DownloadContentType.xls)
                    Else
                        Me.SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "FrequenciaFormadoresAnual.zip", InovarMais.Core.Shared.DownloadContentType.zip)
                    End If
                Case InovarMais.Core.Shared.DownloadContentType.pdf
                    ' PDF output is always merged into one file, whatever the number of classes.
                    Me.SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF), "FrequenciaFormadoresAnual.pdf", InovarMais.Core.Shared.DownloadContentType.pdf)
                Case Else
                    If _ListaPDF.Count = 1 Then
                        Me.SendFile(_ListaPDF(0).ToByteArray, "FrequenciaFormadoresAnual.doc", InovarMais.Core.Shared.DownloadContentType.doc)
                    Else
                        Me.SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "FrequenciaFormadoresAnual.zip", InovarMais.Core.Shared.DownloadContentType.zip)
                    End If
            End Select
        Else
            ' On the bus path, Excel and Word are always zipped, even for one class, while PDF is
            ' merged as on the download path.
            Select Case _Tipo
                Case InovarMais.Core.Shared.DownloadContentType.xls
                    Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(Me.SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "FrequenciaFormadoresAnual", ".zip", InovarMais.Core.Shared.DownloadContentType.zip))
                Case InovarMais.Core.Shared.DownloadContentType.pdf
                    Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF), "FrequenciaFormadoresAnual", ".pdf", InovarMais.Core.Shared.DownloadContentType.pdf))
                Case Else
                    Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(Me.SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "FrequenciaFormadoresAnual", ".zip", InovarMais.Core.Shared.DownloadContentType.zip))
            End Select
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Produces at most one exported stream for a single class and appends it to _ListaPDF.
    ''' Failures while building the report are appended to _ErroBarraProgresso instead of being
    ''' thrown.
    ''' </summary>
    Private Sub GeraMapa(Tipo As InovarMais.Core.Shared.DownloadContentType, IDTurma As Integer, IDEscola As Integer, AnoLetivo As Integer, IntervaloDatas As Boolean, DataInicio As String, DataFim As String, ValorFormulaParaMinutosTempoLectivo As Double)
        Dim strDatas As String = ""
        Dim TD As New DataTable
        ' Without a date range, empty strings are passed for both dates and strDatas stays empty.
        ' With dates A and B, the subtitle becomes "(de A até B) ".
        If IntervaloDatas = True Then
            strDatas = "(de " & DataInicio & " até " & DataFim & ") "
            TD = ServicoImpressoes.ImprimirMapa103(IDEscola, IDTurma, DataInicio, DataFim, AnoLetivo, ValorFormulaParaMinutosTempoLectivo, _SumariosInicioFim)
        Else
            TD = ServicoImpressoes.ImprimirMapa103(IDEscola, IDTurma, "", "", AnoLetivo, ValorFormulaParaMinutosTempoLectivo, _SumariosInicioFim)
        End If

        ' A class with no rows adds no stream, so it is silently left out of the output.
        If TD.Rows.Count = 0 Then Exit Sub

        Try
            ' Using disposes the report after ExportToStream, and the exported stream is added to
            ' the list before that happens.
            Using RPT As New P103_Controlo_TempoHoras_Formadores_Anual
                RPT.Database.Tables(0).SetDataSource(TD)

                ' Subreport 0 is the header and subreport 1 the footer; both take the same logos
                ' table.
                RPT.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                RPT.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                'Cabeçalho(0)
                RPT.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & _NomeImpressao & "'"
                RPT.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(ServicoCurso.DaNomeCursoPelaTurma(IDTurma)) & "'"
                RPT.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"

                RPT.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServicoTurma.DaNomeDaTurma(IDTurma, _AnoCurricular123)) & "'"
                RPT.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"

                ' Month columns follow a school year running from September (Mes1) to August
                ' (Mes12).
                RPT.DataDefinition.FormulaFields("Mes1").Text = "'Setembro'"
                RPT.DataDefinition.FormulaFields("Mes2").Text = "'Outubro'"
                RPT.DataDefinition.FormulaFields("Mes3").Text = "'Novembro'"
                RPT.DataDefinition.FormulaFields("Mes4").Text = "'Dezembro'"
                RPT.DataDefinition.FormulaFields("Mes5").Text = "'Janeiro'"
                RPT.DataDefinition.FormulaFields("Mes6").Text = "'Fevereiro'"
                RPT.DataDefinition.FormulaFields("Mes7").Text = "'Março'"
                RPT.DataDefinition.FormulaFields("Mes8").Text = "'Abril'"
                RPT.DataDefinition.FormulaFields("Mes9").Text = "'Maio'"
                RPT.DataDefinition.FormulaFields("Mes10").Text = "'Junho'"
                RPT.DataDefinition.FormulaFields("Mes11").Text = "'Julho'"
                RPT.DataDefinition.FormulaFields("Mes12").Text = "'Agosto'"

                RPT.DataDefinition.FormulaFields("DataDeXaY").Text = "'" & strDatas & "'"
                ' CStr of a Boolean yields "True" or "False" with no quotes, so the formula gets a
                ' boolean value rather than text.
                RPT.DataDefinition.FormulaFields("RelatorioExcel").Text = CStr(Tipo = InovarMais.Core.Shared.DownloadContentType.xls) & ""

                'Rodapé(1)
                RPT.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P103'"
                RPT.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & _LicenciadoNosRelatorios & "'"
                RPT.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
                ' Also left unquoted so the footer formula gets a boolean value.
                RPT.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

                ' Any type other than xls or pdf is exported as Word, matching the ".doc" handling
                ' in MostraResultado.
                Select Case Tipo
                    Case InovarMais.Core.Shared.DownloadContentType.xls
                        _ListaPDF.Add(RPT.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.Excel))
                    Case InovarMais.Core.Shared.DownloadContentType.pdf
                        _ListaPDF.Add(RPT.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat))
                    Case Else
                        _ListaPDF.Add(RPT.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.WordForWindows))
                End Select
            End Using
        Catch ex As Exception
            ' Appends rather than replaces, so errors from several classes accumulate while the
            ' loop goes on to the next class.
            _ErroBarraProgresso &= ex.ToString & vbNewLine
        End Try
    End Sub

End Class
