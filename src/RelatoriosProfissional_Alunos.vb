' Builds report buttons for professional-course reports: an absence map for subsidy purposes
' (P053), a list of company monitors (P054) and two lists of students in internships (P055,
' P055b). Each button wires its click to a Print routine that opens a choice dialog. The dialog's
' callback queries the data layer and fills a Crystal Reports document with that data plus school
' logos, school name and licence text, then sends the export to the user. P053 gathers one or many
' classes, renders one PDF per class in an async task and merges them. P054 picks PDF, Word or
' Excel itself, while P055 and P055b share P055_Base, which runs the common fill-and-export steps
' and asks each subclass only for its data table, report document and model label.
Imports Relatorios.Common
Imports Gizmox.WebGUI.Forms

''' <summary>
''' P053 keeps its inputs in fields because the work is split across steps: Print snapshots session
''' and configuration values and resets the lists, Imprimir fills _LTurmas and starts the async
''' task, GeraMapa renders PDFs into _ListaPDF and records any error, and MostrarPDFGerado reports
''' the error or sends the merged file.
''' </summary>
Public Class P053
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Dim _send As Boolean = True

    ''' <summary>
    ''' Stores the flag and then runs the same parameterless Print that the button click uses, so
    ''' both entry points open the same dialog.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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
    ''' A new dictionary is built on each read, with every value of ReportDataNeeded set to False,
    ''' so the report declares no extra data needs.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim i As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each el In [Enum].GetValues(GetType(ReportDataNeeded))
                i(el) = False
            Next
            Return i
        End Get
    End Property

    ''' <summary>
    ''' The button is offered only for the single teaching level listed here.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Secundario_ProfissionalTecnicoNocturno}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Dim _pdf As Byte()

    ''' <summary>
    ''' Mapa de faltas para efeitos de subsídios
    ''' </summary>
    Public Sub New(nomeMenu As String)
        ' NomeOriginalBotao must be set before the next call, which receives it to compute the
        ' button text shown for this menu entry.
        NomeOriginalBotao = "P053"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P053")
        ButtonToolTip = "Mapa de faltas para efeitos de subsídios (QREN)"

        ' Resolves to the parameterless Print below, so a click snapshots configuration and opens
        ' the selection dialog.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' These fields are filled from the session and application helpers in Print and are read by
    ''' GeraMapa, which works from them instead of the helpers.
    ''' </summary>
    Dim _LogotiposRelatoriosDataTable As New DataTable()
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _IDDaEscola As Integer = 0
    Dim _AnoLectivoTexto As String = ""

    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = True
    Dim _GetValorFormulaParaMinutosTempoLectivo As Double = 0
    Dim _AnoLectivoInicio1Periodo As Date = Nothing
    Dim _AnoLectivoFim3Periodo As Date = Nothing

    ''' <summary>
    ''' Class identifiers to print; Imprimir appends to it and GeraMapa walks it in order.
    ''' </summary>
    Dim _LTurmas As New List(Of Integer)

    ''' <summary>
    ''' One exported PDF stream per class that had data; MostrarPDFGerado merges them into a single
    ''' file.
    ''' </summary>
    Dim _ListaPDF As New List(Of IO.Stream)

    Dim _AnoCurricular123 As Boolean = False
    ''' <summary>
    ''' Set from the dialog in Imprimir; it drives both the data query and the subtitle in GeraMapa.
    ''' </summary>
    Dim _ComFaltasRecuperadas As Boolean = False

    Dim _SumariosPorInicioFim As Boolean = False

    Private Sub Print()

        Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim applicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        _LogotiposRelatoriosDataTable = applicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = applicationHelper.Escola_Profissional.NomeImpressao
        _IDDaEscola = applicationHelper.Escola.ID
        _AnoLectivoTexto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = applicationHelper.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = applicationHelper.Config_profissional.MostraLicencaNosRelatorios
        _GetValorFormulaParaMinutosTempoLectivo = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()
        _AnoLectivoInicio1Periodo = sessionHelper.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        _AnoLectivoFim3Periodo = sessionHelper.AnoLectivoProfissional.AnoLectivoFim3Periodo

        _AnoCurricular123 = applicationHelper.Config_profissional.AnoCurricular123
        _SumariosPorInicioFim = applicationHelper.Config_profissional.SumariosPorHoraInicioFim

        ' Both lists are cleared before each run so a second click does not reprint the classes or
        ' PDFs of the previous one.
        _LTurmas.Clear()
        _ListaPDF.Clear()

        Dim form = New JEscolherDadosP053()
        ' The dialog calls Imprimir with its two choices; nothing is printed unless it does.
        form.PodeImprimir = AddressOf Imprimir
        form.PopulateForm()

        form.ShowDialog()

    End Sub

    ''' <summary>
    ''' Carrega os dados no PDF para Imprimir
    ''' </summary>
    Private Sub Imprimir(IncluirFaltasRecuperadas As Boolean, TodasTurmas As Boolean)
        _ComFaltasRecuperadas = IncluirFaltasRecuperadas

        Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim applicationHelper As ApplicationHelper
        ' With TodasTurmas, every available course contributes at most one class: the one whose
        ' year text matches the current school year.
        If TodasTurmas = True Then
            applicationHelper = ApplicationHelper.GetFromApplication()

            For Each _Curso In ServicoCurso.PreencheCursosDisponiveis(
                                                                  sessionHelper.AnoLectivoProfissional.AnoLectivoInteiro, applicationHelper.Escola.ID, InovarDal.TiposDeEnsino.Profissional, applicationHelper.Config_profissional.AnoCurricular123)

                Dim Guarda As Boolean = True
                ' Select Case True runs the first Case whose comparison is True, so if a course
                ' has Ano1Texto and Ano2Texto both equal to the current year only PK_Turma1 is
                ' added, and a course matching none adds nothing.
                Select Case Guarda
                    Case _Curso.Ano1Texto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(_Curso.PK_Turma1)
                    Case _Curso.Ano2Texto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(_Curso.PK_Turma2)
                    Case _Curso.Ano3Texto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(_Curso.PK_Turma3)
                End Select
            Next
            ' GeraMapa runs as the async task and MostrarPDFGerado runs after it; GeraMapa marks
            ' the task finished itself in its Finally block.
            StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
        Else
            ' Single-class mode uses the class selected in the report session for this school
            ' year; an id of 0 or less leaves the list empty, so the task produces no PDFs and the
            ' user gets the no-records warning.
            Dim IDTurma = sessionHelper.ReportProfissional.GetIdTurmaPeloAnoLetivo(sessionHelper.AnoLectivoProfissional.AnoLectivoTexto)
            If IDTurma > 0 Then
                _LTurmas.Add(IDTurma)
            End If
            StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Empty means success; GeraMapa resets it at the start and stores the full exception text on
    ''' failure, and MostrarPDFGerado checks it before anything else.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Imprime o mapa
    ''' </summary>
    Private Sub GeraMapa()

        _ErroBarraProgresso = ""

        Try

            ' Classes are handled one by one; a failure in any of them jumps to the Catch, so PDFs
            ' already made stay in _ListaPDF but are not sent, because the error is shown instead.
            For i = 0 To _LTurmas.Count - 1

                Dim _Tabela As DataTable = New DataTable()

                Dim _IDTurma As Integer = _LTurmas.Item(i)
                Dim _NomeTurma As String = ServicoTurma.DaNomeDaTurma(_IDTurma, _AnoCurricular123)

                ' Indexes 0 to 2 are read directly, so the list must hold at least three ids; a
                ' shorter list raises an exception that ends the run through the Catch.
                Dim _lTrimestres = ServicoTurma.DaLista3TurmasCurso(_IDTurma, _IDDaEscola)
                Dim _ID_1Trimestre = _lTrimestres(0)
                Dim _ID_2Trimestre As Integer = _lTrimestres(1)
                Dim _ID_3Trimestre As Integer = _lTrimestres(2)

                Dim _TotalCH As Double = ServicoCurso.DaTotalCargaHorariaCurso(_IDTurma, _ID_1Trimestre, _ID_2Trimestre, _ID_3Trimestre)

                ' The maximum is 5 percent of the total hours rounded up: 1000 hours gives 50, and
                ' 1010 hours gives 50.5 and so 51.
                Dim _Max As Double = Math.Ceiling(_TotalCH * 0.05)

                ' The threshold, the school-year period bounds, the lesson-minute value and both
                ' flags all go into the query that returns the rows for this class.
                _Tabela = ServicoImpressoes.ImprimirMapa053(_IDTurma, _Max, _AnoLectivoInicio1Periodo, _AnoLectivoFim3Periodo, _GetValorFormulaParaMinutosTempoLectivo, _ComFaltasRecuperadas, _SumariosPorInicioFim)

                ' A class with no rows produces no PDF and is left out of the merged file.
                If _Tabela.Rows.Count = 0 Then
                    Continue For
                End If

                Dim _NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
                Dim _PDF As IO.Stream = Nothing

                Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

                ' The layout depends on whether summaries are recorded by start and end time; both
                ' report types are filled the same way below.
                If _SumariosPorInicioFim = True Then
                    report = New P053_MapaFaltasSubsidiosSemTempo()
                Else
                    report = New P053_Mapa_Faltas_Subsidios()
                End If

                ' The Using block disposes the report after each class, once its export stream has
                ' been taken.
                Using report
                    ' Table 0 of the main report gets the class data, and both subreports get the
                    ' logo table; subreport 0 carries the header fields and subreport 1 the footer
                    ' fields.
                    report.Database.Tables(0).SetDataSource(_Tabela)
                    report.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    report.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    ' Formula texts wrapped in single quotes become string literals in the report
                    ' formula.
                    report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                    report.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(_NomeCurso) & "'"
                    report.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(_IDTurma) & "'"
                    report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
                    report.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(_NomeTurma) & "'"
                    ' The total hours go in as quoted text, while Max below goes in unquoted as a
                    ' number.
                    report.DataDefinition.FormulaFields("CargaHoraria").Text = "'" & _TotalCH & "'"
                    ' Replacing a comma with a dot keeps a decimal value readable as a formula
                    ' number where the culture uses a comma decimal separator; since Max is
                    ' already rounded up, it is normally a whole number such as 51.
                    report.DataDefinition.FormulaFields("Max").Text = Replace(_Max, ",", ".") & ""
                    ' Without recovered absences the SubTitulo formula keeps whatever text the
                    ' report itself defines.
                    If _ComFaltasRecuperadas = True Then
                        report.DataDefinition.FormulaFields("SubTitulo").Text = "'(considerando recuperação de faltas)'"
                    End If

                    report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P053'"
                    report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                    report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                    ' The Boolean is concatenated to text, giving True or False for the formula.
                    report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

                    _PDF = report.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat)

                    ' Only non-null streams are kept, so the count checked in MostrarPDFGerado
                    ' reflects the classes actually exported.
                    If _PDF Is Nothing = False Then
                        _ListaPDF.Add(_PDF)
                    End If
                End Using

            Next

        Catch ex As Exception

            _ErroBarraProgresso = ex.ToString()

        Finally

            ' Runs on success and failure alike, so the task is marked finished even after an
            ' error.
            SetAsyncTaskAsFinished()

        End Try

    End Sub

    ''' <summary>
    ''' Mostra PDF gerado
    ''' </summary>
    Private Sub MostrarPDFGerado()

        ' An error takes precedence over any PDFs generated before it.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If


        ' Empty when no class was selected or every class returned no rows.
        If _ListaPDF.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' All collected streams are joined into one PDF in list order and sent as a single
        ' download.
        SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Mapa_Faltas_Subsidios.pdf", InovarMais.Core.Shared.DownloadContentType.PDF)


    End Sub

End Class

''' <summary>
''' P054 has no async step: Print opens a format dialog, and its callback Imprime queries, renders
''' and sends in one pass.
''' </summary>
Public Class P054
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Dim _send As Boolean = True

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim i As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each el In [Enum].GetValues(GetType(ReportDataNeeded))
                i(el) = False
            Next
            Return i
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Secundario_ProfissionalTecnicoNocturno}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Dim _pdf As Byte()

    ''' <summary>
    ''' Relação de monitores das empresas
    ''' </summary>
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P054"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Relação de monitores das empresas"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService

    Private Sub Print()
        ' The dialog calls Imprime with the chosen file type.
        Dim form As JEscolherTipoRelatorioProfissional = New JEscolherTipoRelatorioProfissional
        form.PopulateForm(True)
        form.PodeImprimir = AddressOf Imprime
        form.ShowDialog()
    End Sub

    Private Sub Imprime(Tipo As InovarMais.Core.Shared.DownloadContentType)

        ' The wait cursor has to be reset on each way out, which is done both on the empty-data
        ' branch and at the end.
        Cursor = Cursors.WaitCursor

        ' The first argument is 0, and the second tells the query whether Excel was chosen.
        Dim Tabela As DataTable = ServicoImpressoes.ImprimirMapa054(0, Tipo = InovarMais.Core.Shared.DownloadContentType.Excel)

        If Tabela.Rows.Count = 0 Then

            Cursor = Cursors.Default
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")
            Exit Sub

        End If

        Dim _SessionHelper As SessionHelper = SessionHelper.GetFromSession
        Dim _ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Excel bypasses Crystal Reports entirely: the data table itself is written to an XLSX
        ' byte array.
        If Tipo = InovarMais.Core.Shared.DownloadContentType.Excel Then

            SendFile(Tabela.ExportToNewXLSXByteArrayExcel(False, ""), "Relacao_Monitores_Empresas.xlsx", InovarMais.Core.Shared.DownloadContentType.Excel)

        Else

            Using report As New P054_Relacao_Monitores_Empresas

                report.Database.Tables(0).SetDataSource(Tabela)
                report.Subreports(0).Database.Tables(0).SetDataSource(_ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
                report.Subreports(1).Database.Tables(0).SetDataSource(_ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
                report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_ApplicationHelper.Escola_Profissional.NomeImpressao) & "'"
                report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P054'"
                report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_ApplicationHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
                report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_ApplicationHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
                report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _ApplicationHelper.Config_profissional.MostraLicencaNosRelatorios & ""

                ' Word gives a .doc file; any other non-Excel choice falls through to the PDF
                ' export.
                If Tipo = InovarMais.Core.Shared.DownloadContentType.Word Then
                    SendFile(report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows), "Relacao_Monitores_Empresas.doc", InovarMais.Core.Shared.DownloadContentType.Word)
                Else
                    SendFile(report.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(InovarMais.Core.Shared.DownloadContentType.PDF)), "Relacao_Monitores_Empresas.pdf", InovarMais.Core.Shared.DownloadContentType.PDF)

                End If

            End Using

        End If

        Cursor = Cursors.Default

    End Sub

End Class

''' <summary>
''' P055_Base fixes the shared flow: Print opens the PrePrint dialog, which calls DoPrint, and
''' DoPrint asks the subclass for GetDataTable, CreateReportDocument and NomeModRelatorio while
''' handling header, footer, export and download itself.
''' </summary>
Public MustInherit Class P055_Base
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Protected _send As Boolean = True

    ''' <summary>
    ''' Must return a table whose columns match table 0 of the report created by
    ''' CreateReportDocument; a table with zero rows makes DoPrint warn and stop.
    ''' </summary>
    Protected MustOverride Function GetDataTable() As DataTable
    Protected MustOverride Function CreateReportDocument() As CrystalDecisions.CrystalReports.Engine.ReportDocument
    Protected MustOverride ReadOnly Property NomeModRelatorio As String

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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim i As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each el In [Enum].GetValues(GetType(ReportDataNeeded))
                i(el) = False
            Next
            Return i
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Secundario_ProfissionalTecnicoNocturno}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Protected _pdf As Byte()

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    ''' <summary>
    ''' Only the PDF, Word or Excel option is offered; the chosen settings arrive in DoPrint as a
    ''' PrePrintDTO.
    ''' </summary>
    Public Sub Print()
        ' uses PrePrint dialog to show options to the user
        Dim availableOptions = {
            Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})
        }.ToList()

        PrePrint.Open(AddressOf DoPrint, availableOptions.ToArray())
    End Sub

    Protected Sub DoPrint(conf As PrePrintDTO)

        Cursor = Cursors.WaitCursor
        Dim _SessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim _ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Data is fetched before the report is created, so an empty table stops without building a
        ' report document.
        Dim Tabela As DataTable = GetDataTable()

        If Tabela.Rows.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Using report = CreateReportDocument()

            report.Database.Tables(0).SetDataSource(Tabela)
            report.Subreports(0).Database.Tables(0).SetDataSource(_ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            report.Subreports(1).Database.Tables(0).SetDataSource(_ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_ApplicationHelper.Escola_Profissional.NomeImpressao) & "'"
            report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _SessionHelper.AnoLectivoProfissional.AnoLectivoTexto & "'"
            ' The class label is the professional year name, then a space, then the session's
            ' class name.
            report.DataDefinition.FormulaFields("Turma").Text = "'" & _SessionHelper.ReportProfissional.NomeAnoDoProfissional + " " + UtilsProfissional.FazTexto(_SessionHelper.Report.Nome_Turma) & "'"

            report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'" & NomeModRelatorio & "'"
            report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_ApplicationHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_ApplicationHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _ApplicationHelper.Config_profissional.MostraLicencaNosRelatorios & ""

            Dim stream As IO.Stream = Nothing
            ' Word and Excel set their own extension on conf; the PDF branch keeps conf.Extensao
            ' as PrePrint supplied it.
            If conf.Formato = InovarMais.Core.Shared.DownloadContentType.Word Then
                stream = report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
                conf.Extensao = ".doc"
            ElseIf conf.Formato = InovarMais.Core.Shared.DownloadContentType.Excel Then
                stream = report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.Excel)
                conf.Extensao = ".xls"
            Else
                stream = report.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(InovarMais.Core.Shared.DownloadContentType.PDF))
            End If
            ' Both subclasses use the same base file name, so P055 and P055b downloads differ only
            ' by content.
            SendFile(stream, "Relacao_Alunos_Estagio" & conf.Extensao, conf.Formato)

        End Using

        Cursor = Cursors.Default
    End Sub

End Class

''' <summary>
''' Relação de alunos em estágio
''' </summary>
Public Class P055
    Inherits P055_Base

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P055"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Relação de alunos em estágio"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    Protected Overrides ReadOnly Property NomeModRelatorio As String
        Get
            Return "Mod. P055"
        End Get
    End Property

    Protected Overrides Function CreateReportDocument() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Return New P055_Relacao_Alunos_Estagio()
    End Function

    ''' <summary>
    ''' Builds the table in memory with the four columns the P055 report reads, from the FCT student
    ''' list of the session's class.
    ''' </summary>
    Protected Overrides Function GetDataTable() As DataTable
        Dim Tabela As New DataTable()
        Dim _SessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim _ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Tabela.Columns.Add("Nome", GetType(String))
        Tabela.Columns.Add("Empresa", GetType(String))
        Tabela.Columns.Add("Monitor", GetType(String))
        Tabela.Columns.Add("Prof_Orientador", GetType(String))
        Tabela.AcceptChanges()

        ' The second argument is the configuration setting NumPautaTurmaProcesso, passed through
        ' unchanged.
        For Each _Aluno In ServicoTurma.DaListaAlunosFCT(_SessionHelper.Report.FK_Turma, _ApplicationHelper.Config_profissional.NumPautaTurmaProcesso)

            ' Students with an FCT enrolment id of 0 are left out; a student with no internships
            ' gets one row with blank company, monitor and advisor; otherwise there is one row per
            ' internship, so a student with two internships appears twice.
            If _Aluno.PK_MatriculaAlunoFCT = 0 Then
                Continue For
            ElseIf _Aluno._Estagio.Count = 0 Then
                Tabela.Rows.Add(_Aluno.Nome, "", "", "")

            Else
                For Each _Estagio In _Aluno._Estagio
                    Tabela.Rows.Add(_Aluno.Nome, _Estagio._NomeEmpresa, _Estagio._NomeMonitor, _Estagio._NomeOrientador)
                Next

            End If

            ' Rows are committed after each student, so the table is returned with no pending
            ' changes.
            Tabela.AcceptChanges()

        Next

        Return Tabela
    End Function

End Class

''' <summary>
''' P055b reuses the base flow and differs only in data source, report layout and footer label.
''' </summary>
Public Class P055b
    Inherits P055_Base

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P055b"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Relação de alunos em estágio (com data início/fim)"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService

    Protected Overrides ReadOnly Property NomeModRelatorio As String
        Get
            Return "Mód. P055b"
        End Get
    End Property

    Protected Overrides Function CreateReportDocument() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Return New P055b_Relacao_Alunos_Estagio_InicioFim()
    End Function

    Protected Overrides Function GetDataTable() As DataTable
        Dim _SessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim _ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Unlike P055, the rows come ready-made from the data layer, for the session's class and
        ' the same configuration setting.
        Return ServicoImpressoes.ImprimirMapa055b(_SessionHelper.Report.FK_Turma, _ApplicationHelper.Config_profissional.NumPautaTurmaProcesso)
    End Function

End Class
