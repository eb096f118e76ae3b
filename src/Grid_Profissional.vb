' Two report buttons for the professional teaching level build Crystal Reports and send the result
' to the user as a download. P115 lists the PAP projects of the class held in the session's report
' settings, sorts them, fills the header and footer subreports and sends one PDF. P116 opens a
' date-range dialog limited to the school year. When the dialog calls back, P116 copies session
' and application settings into fields and runs the report build as an async task, which makes one
' stream per returned DataTable. It then either merges the PDFs or zips the Word files. In both
' classes, Print(send) stores the flag and then runs the same private Print that the button click
' triggers.
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core.Shared
Imports InovarAlunos.Constants.AccessControl
Imports InovarMais.Core.Desktop
Imports InovarServices.Extensions
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms


''' <summary>
''' Report button P115: a PAP project listing (student, project, accompanying teacher) for a single
''' class, built in one synchronous pass.
''' </summary>
Public Class P115
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private sImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private sTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private sCurso As New CursoService
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P115"
        ' The visible name comes from EscolaService, given the menu name and the code "P115",
        ' which is passed both as the original button name and as the report code.
        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P115")
        ButtonToolTip = "Listagem de projetos de PAP"

        ' Binds the parameterless private Print overload as the click action, so a click and
        ' Print(send) end up running the same code.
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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub
    Public Overridable ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.Profissional}
        End Get
    End Property
    ''' <summary>
    ''' Maps every ReportDataNeeded value to False, so this report asks the caller for none of those
    ''' data kinds.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(v) = False
            Next
            Return result
        End Get
    End Property
    ''' <summary>
    ''' Reads the class from the session, fills a four-column table from the class's PAP students,
    ''' sorts it, fills the report and its two subreports, and sends a PDF.
    ''' </summary>
    Private Sub Print()
        Me.Cursor = Cursors.WaitCursor
        Dim SessionSHelper = SessionHelper.GetFromSession
        Dim dt As New DataTable
        Dim IDTurma As Integer = SessionSHelper.Report.FK_Turma
        Dim NomeTurma As String = SessionSHelper.Report.Nome_Turma
        ' An ID of 0 means no class was chosen. The cursor is reset here because Exit Sub skips
        ' the reset at the end.
        If IDTurma = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não indicou a Turma.", "Impressões")
            Exit Sub
        End If
        dt.Columns.Add("Processo", GetType(Integer))
        dt.Columns.Add("Aluno", GetType(String))
        dt.Columns.Add("Projeto", GetType(String))
        dt.Columns.Add("ProfAcompanhante", GetType(String))
        dt.AcceptChanges()

        Dim AppHelper As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim AlunosLista As List(Of DTOAlunosPAP) = sTurma.DaListaAlunosPAP(IDTurma)
        For Each i In AlunosLista
            ' Each DTOAlunosPAP gives one row, in column order Processo, Aluno, Projeto,
            ' ProfAcompanhante.
            dt.Rows.Add(i.Processo, i.Nome, i.Projecto, i.OrientadorReduzido)
        Next
        dt.AcceptChanges()
        Dim view As DataView = dt.DefaultView
        ' The school setting decides the order. When it is True, rows sort by the integer process
        ' number; otherwise they sort alphabetically by student name.
        If AppHelper.Config_profissional.NumPautaTurmaProcesso Then
            view.Sort = "Processo"
        Else
            view.Sort = "Aluno"
        End If

        Dim cursoNome = sCurso.DaNomeCursoPelaTurma(IDTurma)
        Using rpt As New P115_Listagem_PAP
            ' Both subreports get the logo table. Subreport 0 is the header (school, course,
            ' course years) and subreport 1 is the footer (model code and licensing).
            rpt.Subreports(0).Database.Tables(0).SetDataSource(AppHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            rpt.Subreports(1).Database.Tables(0).SetDataSource(AppHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Formula text is wrapped in single quotes so Crystal reads it as a string literal.
            ' Names go through FazTexto first, while AnoInicioFim is inserted as returned.
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(AppHelper.Escola_Profissional.NomeImpressao) & "'"
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(cursoNome) & "'"
            rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & sTurma.DaAnoInicioFimCurso(IDTurma) & "'"
            ' view.ToTable copies the rows in the sort order set above, so the report gets them
            ' already ordered.
            rpt.Database.Tables(0).SetDataSource(view.ToTable)

            rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionSHelper.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & SessionSHelper.ReportProfissional.NomeAnoDoProfissional & " " & UtilsProfissional.FazTexto(NomeTurma) & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P115'"
            rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(AppHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(AppHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' The Boolean is turned into the text True or False without quotes, so the formula
            ' holds a Crystal Boolean rather than a string.
            rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & AppHelper.Config_profissional.MostraLicencaNosRelatorios & ""
            ' Exports to PDF with the Crystal format that matches the download type and sends it
            ' as ListagemProjetosPAP.pdf.
            Me.SendFile(rpt.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat()), "ListagemProjetosPAP.pdf", DownloadContentType.Pdf)
        End Using
        Me.Cursor = Cursors.Default
    End Sub

End Class
''' <summary>
''' Report button P116: a course execution map over a date range. The work is split into dialog,
''' background generation and result delivery, which share state through the private fields below.
''' </summary>
Public Class P116
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private sImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private sCurso As New CursoService
    Private sTurma As New InovarProfissionalDAL.DAL.TurmaService
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P116"
        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P116")
        ButtonToolTip = "Mapa de execução de curso"

        SetActionToPrintClick(AddressOf Print)
    End Sub
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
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
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(v) = False
            Next
            Return result
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.Profissional}
        End Get
    End Property
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Clears the class list and opens the date dialog. For a school year N held in
    ''' AnoLectivoInteiro, the allowed range runs from 1 September of N to 31 August of N+1.
    ''' </summary>
    Private Sub Print()
        _LIDturma.Clear()
        Dim AnoLectivo As SessionHelperAnoLectivoProfissional = SessionHelper.GetFromSession.AnoLectivoProfissional
        Dim Janela As New JEscolherIntervaloDatasProfissional
        Dim Data_Inicio As Date = Utils.CDateMinha("01-09-" & AnoLectivo.AnoLectivoInteiro)
        Dim Data_Fim As Date = Utils.CDateMinha("31-08-" & (AnoLectivo.AnoLectivoInteiro + 1))
        Janela.Data_Minima = Data_Inicio
        Janela.Data_Maxima = Data_Fim
        Janela.MostraOpcaoWord = True
        Janela.PopulateForm(True)
        ' ImprimeMapa runs when the user confirms the dialog. It receives the chosen dates and
        ' options.
        Janela.PodeImprimir = AddressOf ImprimeMapa
        Janela.ShowDialog()
    End Sub
    ''' <summary>
    ''' These fields are filled in ImprimeMapa before the async task starts. GeraMapa and
    ''' GeraRelatorio read only these fields, not the session or application helpers.
    ''' </summary>
    Private _LIDturma As New List(Of Integer)
    Private _IDTurma As Integer = 0
    Private _NomeTurma As String = ""
    Private _NomeCurso As String = ""
    Private _AnoInicioFimCurso As String = ""
    Private _DataInicio As Date = Nothing, _DataFim As Date = Nothing
    ''' <summary>
    ''' Holds one exported stream per DataTable, in Word or PDF format depending on _ImpEmWord.
    ''' </summary>
    Private _ListaPDF As New List(Of IO.Stream)
    Private _IDDaEscola As Integer = 0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _ImpEmWord As Boolean = False
    Private _OrdenarPorProcesso As Boolean = False
    Private _TodasDisciplinasCurso As Boolean = False
    ''' <summary>
    ''' Exception text captured on the background path and shown by MostraResultados. An empty value
    ''' means success.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    Private Sub ImprimeMapa(ByVal DataDe As Date, ByVal DataAte As Date, ByVal ImpWord As Boolean, MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean, TodasDisciplinasDoCurso As Boolean)
        Dim SH = SessionHelper.GetFromSession
        Dim APPH = ApplicationHelper.GetFromApplication()
        _IDTurma = 0
        ' Takes the first of the three course-year slots whose AnoLectivo text starts with the
        ' same four digits as the current school year. For example, if slot 2 matches, _IDTurma
        ' becomes Cursos_IDTurma2. If a slot's first four characters are not numeric, CInt throws.
        Select Case True
            Case CInt(Mid(SH.ReportProfissional.Cursos_AnoLectivo1, 1, 4)) = SH.AnoLectivoProfissional.AnoLectivoInteiro
                _IDTurma = SH.ReportProfissional.Cursos_IDTurma1
            Case CInt(Mid(SH.ReportProfissional.Cursos_AnoLectivo2, 1, 4)) = SH.AnoLectivoProfissional.AnoLectivoInteiro
                _IDTurma = SH.ReportProfissional.Cursos_IDTurma2
            Case CInt(Mid(SH.ReportProfissional.Cursos_AnoLectivo3, 1, 4)) = SH.AnoLectivoProfissional.AnoLectivoInteiro
                _IDTurma = SH.ReportProfissional.Cursos_IDTurma3
        End Select
        If _IDTurma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        _DataInicio = DataDe
        _DataFim = DataAte
        _ImpEmWord = ImpWord
        ' The year-1 class is always added. Classes for years 2 and 3 are added only when their
        ' start year is not later than the current year, so the list covers the course up to now.
        _LIDturma.Add(SH.ReportProfissional.Cursos_IDTurma1)
        If CInt(Mid(SH.ReportProfissional.Cursos_AnoLectivo2, 1, 4)) <= SH.AnoLectivoProfissional.AnoLectivoInteiro Then
            _LIDturma.Add(SH.ReportProfissional.Cursos_IDTurma2)
        End If
        If CInt(Mid(SH.ReportProfissional.Cursos_AnoLectivo3, 1, 4)) <= SH.AnoLectivoProfissional.AnoLectivoInteiro Then
            _LIDturma.Add(SH.ReportProfissional.Cursos_IDTurma3)
        End If
        _NomeCurso = sCurso.DaNomeCursoPelaTurma(_IDTurma)
        _NomeTurma = sTurma.DaNomeDaTurma(_IDTurma, APPH.Config_profissional.AnoCurricular123)
        _AnoInicioFimCurso = sTurma.DaAnoInicioFimCurso(_IDTurma)
        ' A fresh list for each run, so streams from an earlier run are not merged into this one.
        _ListaPDF = New List(Of IO.Stream)
        _IDDaEscola = APPH.Escola.ID
        _LogotiposRelatoriosDataTable = APPH.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = APPH.Escola_Profissional.NomeImpressao
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = APPH.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = APPH.Config_profissional.MostraLicencaNosRelatorios

        _OrdenarPorProcesso = APPH.Config_profissional.NumPautaTurmaProcesso
        _TodasDisciplinasCurso = TodasDisciplinasDoCurso

        ' When all course disciplines are requested, the report shows "<Todas>" instead of the
        ' class name.
        If _TodasDisciplinasCurso Then
            _NomeTurma = "<Todas>"
        End If
        ' GeraMapa runs as the task body and MostraResultados runs once the task is marked
        ' finished.
        StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultados, 300, "", Nothing)
    End Sub
    ''' <summary>
    ''' Any exception is stored as text instead of being thrown, and Finally always marks the task
    ''' finished, so MostraResultados runs on both success and failure.
    ''' </summary>
    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            ' Each returned DataTable becomes a separate report stream, in the same order as the
            ' list.
            Dim ListaDTRes As List(Of DataTable) = sImpressoes.ImprimirMapa116(_IDDaEscola, _DataInicio, _DataFim, _LIDturma, _IDTurma, _OrdenarPorProcesso, _TodasDisciplinasCurso)
            For I = 0 To ListaDTRes.Count - 1
                _ListaPDF.Add(GeraRelatorio(ListaDTRes.Item(I)))
            Next
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub
    ''' <summary>
    ''' Builds one report from DT. Row 0 must exist and must have the columns NomeDisciplina1 to
    ''' NomeDisciplina10 and NomeDisciplina_Total, which supply the column headings. An empty table
    ''' or a DBNull heading throws here, and GeraMapa catches it.
    ''' </summary>
    Private Function GeraRelatorio(DT As DataTable) As IO.Stream
        Dim res As IO.Stream = Nothing
        Using Rpt As New P116_Execucao_Curso
            Rpt.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            Rpt.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            Rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
            Rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(_NomeCurso) & "'"
            Rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & _AnoInicioFimCurso & "'"
            Rpt.Database.Tables(0).SetDataSource(DT)
            Rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(_NomeTurma) & "'"
            Rpt.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & _DataInicio.ToShortDateString & " Até " & _DataFim.ToShortDateString & "'"
            ' Headings Disc1 to Disc10 map to NomeDisciplina1 to NomeDisciplina10, and Disc11
            ' takes the total column's heading.
            For i As Integer = 1 To 10
                Rpt.DataDefinition.FormulaFields("Disc" & i).Text = "'" & UtilsProfissional.FazTexto(CStr(DT.Rows(0)("NomeDisciplina" & i))) & "'"
            Next
            Rpt.DataDefinition.FormulaFields("Disc11").Text = "'" & UtilsProfissional.FazTexto(CStr(DT.Rows(0)("NomeDisciplina_Total"))) & "'"

            Rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P116'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""
            ' The export format follows the Word option chosen in the dialog.
            If _ImpEmWord Then
                res = Rpt.ExportToStream(ExportFormatType.WordForWindows)
            Else
                res = Rpt.ExportToStream(ExportFormatType.PortableDocFormat)
            End If
        End Using
        Return res
    End Function
    ''' <summary>
    ''' Runs after the task. It shows the captured error if there is one, warns if nothing was
    ''' produced, and otherwise sends the streams.
    ''' </summary>
    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            ' The list is empty when ImprimirMapa116 returned no tables.
            If _ListaPDF.Count = 0 Then
                Me.Cursor = Cursors.Default
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Else
                Me.Cursor = Cursors.WaitCursor
                If _ImpEmWord Then
                    ' Word output is not merged. Each stream is zipped as a .doc entry and sent as
                    ' one zip file.
                    Me.SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "Execucao_Curso.zip", DownloadContentType.Zip)
                Else
                    ' PDF output is merged into one document and sent as Execucao_Curso.pdf.
                    Me.SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Execucao_Curso.pdf", DownloadContentType.Pdf)
                End If
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub
End Class
