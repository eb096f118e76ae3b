' Builds three downloadable reports for the vocational level: P120, a general list of classes;
' P121, the teachers assigned to recovery exams for each course; and PGrafico, a print of the
' chart held in the session. Each class routes its button click to a private Print, which checks
' preconditions and opens a dialog. The dialog's callback starts a background step that builds the
' report. A completion step then shows an error, shows a "no data" warning or sends the file. The
' background and completion steps share only instance fields, so each run resets its error text
' and collections before the background work fills them.
Imports Gizmox.WebGUI.Forms
Imports InovarProfissionalDAL.DAL
Imports InovarServices.CrystalReportsExtensions
Imports System.Collections.Generic
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports System.Web.UI.WebControls

Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Charts
Imports InovarMais.Reporting

''' <summary>
''' Report button for the general class list. It exports as Excel, Word or PDF, depending on the
''' type picked in the dialog.
''' </summary>
Public Class P120
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Dim sImpressoes As New ImpressoesServiceNew()

    ''' <summary>
    ''' These fields hold application and session values copied in Print before the background task
    ''' starts. GeraMapa and GeraRelatorio read only these fields, not the helpers.
    ''' </summary>
    Dim _IDDaEscola As Integer = 0
    Dim _AnoLetivoTexto As String = ""
    Dim _AnoLetivo As Integer = 0
    Dim _LogotiposRelatoriosDataTable As New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False
    Dim _LocalidadeImpressao As String = ""
    Dim _report As Stream
    ''' <summary>
    ''' Default title for the class-teacher column. Print swaps it for the educational-advisor title
    ''' for schools whose NIF is in the business-context list.
    ''' </summary>
    Dim _TituloDT As String = "DIRETOR(A) DE TURMA"
    Dim _AnoCurricular123 As Boolean = False

    Sub New(ByVal nomeMenu As String)
        MyBase.New()

        NomeOriginalBotao = "P120"
        ' The short button name comes from EscolaService, using the menu name and the code "P120".
        ' The tooltip doubles as the long report name.
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P120")
        ButtonToolTip = "Lista geral de turmas"

        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub
    ''' <summary>
    ''' Interface entry point: it stores the send flag and then runs the same flow as a button
    ''' click.
    ''' </summary>
    Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#Region "Property Getters"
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
    ''' Maps every ReportDataNeeded value to False, so the report declares none of that data as
    ''' needed.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(v) = False
            Next

            Return ret
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Copies school, licensing, school-year and curricular-year settings into fields, then opens
    ''' the report-type dialog. Nothing is queried here; the query runs in GeraMapa.
    ''' </summary>
    Private Overloads Sub Print()
        Dim e As ApplicationHelperEscolaProfissional = ApplicationHelper.GetFromApplication.Escola_Profissional
        Dim a As SessionHelperAnoLectivoProfissional = SessionHelper.GetFromSession.AnoLectivoProfissional
        _IDDaEscola = ApplicationHelper.GetFromApplication.Escola.ID
        _LogotiposRelatoriosDataTable = e.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = e.NomeImpressao
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios
        _LocalidadeImpressao = e.EscolaConcelhoFreguesiaImprimir
        _AnoLetivo = a.AnoLectivoInteiro
        _AnoLetivoTexto = a.AnoLectivoTexto
        _AnoCurricular123 = ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123

        If _ListaNIFsEscolasContextoEmpresarial.Contains(e.NIF) Then
            _TituloDT = "ORIENTADOR(A) EDUCATIVO(A)"
        End If

        ' The dialog is given AbreProgressBar as its print callback and passes it the chosen
        ' download type.
        Dim Dial As New JEscolherTipoRelatorioProfissional
        Dial.PopulateForm(True)
        Dial.PodeImprimir = AddressOf AbreProgressBar
        Dial.ShowDialog()
    End Sub
    ''' <summary>
    ''' Holds the enum's default value until the dialog supplies a type. Any value other than Excel
    ''' or Word ends up as PDF in both GeraRelatorio and MostraResultados.
    ''' </summary>
    Private _Tipo As DownloadContentType = Nothing
    Private Sub AbreProgressBar(ByVal Tipo As DownloadContentType)
        _Tipo = Tipo
        ' Runs GeraMapa as the background work and MostraResultados once it has been marked
        ' finished.
        StartAsyncTask(AddressOf GeraMapa,
                       AddressOf MostraResultados, 300, "", Nothing)
    End Sub
    Private _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' Clears any previous error before running, then stores the full exception text instead of
    ''' throwing. The Finally block marks the task finished even when the query or export fails, so
    ''' MostraResultados always runs.
    ''' </summary>
    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            Dim DT As DataTable = sImpressoes.Imprimir_P120(_IDDaEscola, _AnoLetivo, _AnoCurricular123)
            ' Stays Nothing when the query returns no rows; MostraResultados turns that into the
            ' "no data" warning.
            _report = GeraRelatorio(DT)
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing for an empty table. Otherwise it fills the Crystal report and its two
    ''' subreports, then exports in the format held in _Tipo.
    ''' </summary>
    Private Function GeraRelatorio(ByVal DT As DataTable) As System.IO.Stream
        Dim report As System.IO.Stream = Nothing
        If DT.Rows.Count = 0 Then
            Return report
        End If

        ' Using disposes the report document after export; the returned stream is used later by
        ' MostraResultados.
        Using P120 = New P120_ListaGeralTurmas
            With P120
                ' Both subreports read the logos table. Subreport 0 gets the school name with a
                ' blank course and blank years; subreport 1 gets the model label and licensing
                ' text.
                .Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                .Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                ' Formula values are wrapped in single quotes so Crystal reads them as string
                ' literals. The school year and title are concatenated without FazTexto.
                .Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(_EscolaNomeEscolaImpressao) & "'"
                .Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "''"
                .Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "''"

                .Database.Tables(0).SetDataSource(DT)
                .DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLetivoTexto & "'"
                .DataDefinition.FormulaFields("TituloDT").Text = "'" & _TituloDT & "'"
                .Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P120'"
                .Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(_LicenciadoNosRelatorios) & "'"
                .Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(_NomeEmpresaNosRelatorios) & "'"
                ' Concatenating the Boolean with "" gives the formula the text True or False.
                .Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

                Select Case _Tipo
                    Case DownloadContentType.Excel
                        report = .ExportToStream(ExportFormatType.Excel)
                    Case DownloadContentType.WordForWindows
                        report = .ExportToStream(ExportFormatType.WordForWindows)
                    Case Else
                        report = .ExportToStream(ExportFormatType.PortableDocFormat)
                End Select
            End With
        End Using

        Return report
    End Function
    ''' <summary>
    ''' Checks in order: a stored error is shown and stops the flow; a missing report gives the "no
    ''' data" warning; otherwise the stream is sent with the extension matching _Tipo.
    ''' </summary>
    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Return
        End If

        If _report Is Nothing Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Return
        End If

        ' The wait cursor is shown only around the download and reset afterwards.
        Me.Cursor = Cursors.WaitCursor
        Select Case _Tipo
            Case DownloadContentType.Excel
                SendFile(_report, "Lista Geral Turmas.xls", DownloadContentType.Excel)
            Case DownloadContentType.WordForWindows
                SendFile(_report, "Lista Geral Turmas.doc", DownloadContentType.WordForWindows)
            Case Else
                SendFile(_report, "Lista Geral Turmas.pdf", DownloadContentType.PortableDocFormat)
        End Select
        Me.Cursor = Cursors.Default
    End Sub
#End Region

End Class


''' <summary>
''' Report button for teacher assignment in the active recovery period. It builds one PDF per course
''' and merges them into a single download.
''' </summary>
Public Class P121
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Dim sImpressoes As New InovarProfissionalDAL.DAL.ImpressoesServiceNew()
    Dim sRecup As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService()
    ''' <summary>
    ''' Per-course PDF streams collected by GeraMapa. Courses with no rows add nothing.
    ''' </summary>
    Dim _LPDFS As New List(Of IO.Stream)
    ''' <summary>
    ''' The active recovery period found in Print; GeraMapa queries by its key.
    ''' </summary>
    Private _Epoca As InovarProfissionalDAL.DALDTOs.DTOEpocasRecuperacao = Nothing
    ''' <summary>
    ''' Course id to course name for the active period; it fills the dialog and supplies names for
    ''' printing.
    ''' </summary>
    Private _DictCursos As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' The courses to print in the current run, taken from _DictCursos in PreparaMapa.
    ''' </summary>
    Private _DictCursosImpressao As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Module-ordering setting from the vocational config, passed to the P121 query.
    ''' </summary>
    Private _OrdemANQModulos As Boolean = True

    Sub New(ByVal nomeMenu As String)
        MyBase.New()

        NomeOriginalBotao = "P121"
        ButtonToolTip = "Época de recuperação - Atribuição de docentes"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub
    Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#Region "Property Getters"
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
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(v) = False
            Next

            Return ret
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Stops with a warning before any dialog when no recovery period is active for the school and
    ''' school year.
    ''' </summary>
    Private Overloads Sub Print()
        Dim s As SessionHelper = SessionHelper.GetFromSession
        Dim a As ApplicationHelper = ApplicationHelper.GetFromApplication
        _Epoca = sRecup.DaEpocaRecuperacaoActiva(a.Escola.ID, s.AnoLectivoProfissional.AnoLectivoInteiro)
        If _Epoca Is Nothing Then
            MyMsg.W("Não existe uma época ativa", "Impressões")
            Return
        End If

        _DictCursos = sRecup.GetListaCursosProvasRecuperacao(_Epoca.PK_EpocaRecuperacao)

        _OrdemANQModulos = a.Config_profissional.ConfigOrdemNAturalModulos

        Dim d As New JEscolherDadosP121
        d.PopulateForm(_DictCursos)
        d.PodeImprimir = AddressOf PreparaMapa
        d.ShowDialog()
    End Sub
    ''' <summary>
    ''' Dialog callback. An id of -1 selects every course; any other id selects that course alone.
    ''' An id missing from _DictCursos makes the lookup throw.
    ''' </summary>
    Private Sub PreparaMapa(ByVal IdCurso As Integer)
        ' Clears the previous run's PDFs so they are not merged again.
        _LPDFS.Clear()
        _DictCursosImpressao.Clear()

        If IdCurso = -1 Then
            _DictCursosImpressao = _DictCursos
        Else
            _DictCursosImpressao.Add(IdCurso, _DictCursos(IdCurso))
        End If

        StartAsyncTask(AddressOf GeraMapa,
                       AddressOf Imprime, 300, "", Nothing)
    End Sub
    Private _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' Queries and renders each selected course in turn. An exception stops the loop; Imprime then
    ''' shows the error and does not send the PDFs already built.
    ''' </summary>
    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            For Each IdCurso As Integer In _DictCursosImpressao.Keys
                Dim DT As DataTable = sImpressoes.Imprimir_P121(IdCurso, _Epoca.PK_EpocaRecuperacao, _OrdemANQModulos)
                Dim PDF As IO.Stream = GeraRelatorio(_DictCursosImpressao(IdCurso), DT)
                If Not PDF Is Nothing Then _LPDFS.Add(PDF)
            Next
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing for an empty table. Otherwise it renders the P121 report with the course
    ''' name, model "P121" and a blank year range, and wraps the PDF bytes in a MemoryStream.
    ''' </summary>
    Private Function GeraRelatorio(ByVal NomeCurso As String, ByVal DT As DataTable) As IO.Stream
        Dim PDF As IO.Stream = Nothing
        If DT.Rows.Count = 0 Then
            Return PDF
        End If

        Dim rds = New Relatorios.Profissional.P121.Construtor()
        rds.AnoInicioFim = ""
        rds.NomeCurso = NomeCurso
        rds.NomeMod = "P121"

        Dim report As New Relatorios.Profissional.P121(rds)
        report.AddSource(DT)

        PDF = New MemoryStream(report.ToPDF())
        Return PDF
    End Function
    ''' <summary>
    ''' Shows a stored error as a warning, or warns when no course produced a PDF. Otherwise it
    ''' merges the collected streams into one byte array and sends it as a single PDF.
    ''' </summary>
    Private Sub Imprime()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.W(_ErroBarraProgresso)
            Return
        End If

        If _LPDFS.Count = 0 Then
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        Dim f As Byte() = Utils.JuntarVariosPDFsNumSo(Me, _LPDFS, False)
        SendFile(f, "Atribuicao_Docentes.pdf", DownloadContentType.PortableDocFormat)
        Me.Cursor = Cursors.Default
    End Sub
#End Region

End Class

''' <summary>
''' Report button that prints the chart currently stored in the Telerik chart session helper, with
''' the school's logos and licensing text.
''' </summary>
Public Class PGrafico
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Dim _Opcoes As PrePrintDTO

    Sub New(ByVal nomeMenu As String)
        MyBase.New()

        NomeOriginalBotao = "Grafico"
        ButtonToolTip = "Imprimir Gráfico"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub
    Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#Region "Property Getters"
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
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(v) = False
            Next

            Return ret
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Warns and stops when the session holds no chart stream. Otherwise it opens the pre-print
    ''' dialog, which offers PDF or Word and calls Imprime with the chosen options.
    ''' </summary>
    Private Overloads Sub Print()

        If SessionHelperGraficosTelerik.CurrentChartStream Is Nothing Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Return
        End If

        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.PDF_DOC)

    End Sub
    ''' <summary>
    ''' Builds a one-column, one-row table that holds the chart bytes as the main report's data
    ''' source. The subreport roles are the reverse of P120: here subreport 1 gets the school name
    ''' and subreport 0 gets the model and licensing text.
    ''' </summary>
    Private Sub Imprime(ByVal data As PrePrintDTO)
        Dim dt As New DataTable
        Dim a As ApplicationHelper = ApplicationHelper.GetFromApplication
        dt.Columns.Add("Imagem", GetType(Byte()))
        dt.AcceptChanges()

        dt.Rows.Add(New Object() {SessionHelperGraficosTelerik.CurrentChartStream})

        Using r As New P_Graficos()
            Dim sr = r.Subreports

            r.Database.Tables(0).SetDataSource(dt)
            r.Subreports(0).Database.Tables(0).SetDataSource(a.Escola_Profissional.LogotiposRelatoriosDataTable)
            r.Subreports(1).Database.Tables(0).SetDataSource(a.Escola_Profissional.LogotiposRelatoriosDataTable)
            r.Subreports(1).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(a.Escola_Profissional.NomeImpressao) & "'"

            ' The report title is the chart title from the session, wrapped in quotes as a string
            ' literal.
            r.DataDefinition.FormulaFields("TituloReport").Text = "'" & FazTexto(SessionHelperGraficosTelerik.CurrentChartTitle) & "'"

            r.Subreports(0).DataDefinition.FormulaFields("NomeMod").Text = "'Grafico'"
            r.Subreports(0).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(a.Config_profissional.LicenciadoNosRelatorios) & "'"
            r.Subreports(0).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(a.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            r.Subreports(0).DataDefinition.FormulaFields("MostraLicenciamento").Text = a.Config_profissional.MostraLicencaNosRelatorios & ""

            ' Word gives .doc and PDF gives .pdf; any other format falls back to .zip.
            Dim FileExt As String
            Select Case data.Formato
                Case DownloadContentType.WordForWindows
                    FileExt = ".doc"
                Case DownloadContentType.PortableDocFormat
                    FileExt = ".pdf"
                Case Else
                    FileExt = ".zip"
            End Select
            ' Export happens inside the Using block, while the report document is still open. The
            ' chosen format is converted to its Crystal equivalent for export and passed unchanged
            ' to SendFile.
            SendFile(r.ExportToStream(data.Formato.ToCrystalFormat), "Grafico" & FileExt, data.Formato)
        End Using
    End Sub
#End Region
End Class
