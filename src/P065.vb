' Builds the attendance-register report ("Registo de Presenças") for the class and subject held in
' the session. The flow runs from the button click to Print(), which opens a selection dialog, and
' then to its VerificaMapa065 callback. The callback picks one of three layouts: a blank register,
' a register with lesson columns, or a complete register with per-student attendance totals. Each
' layout cuts the month's lesson summaries into pages of 12 columns and renders every page through
' the report engine in GeraMapa065. The pages are then merged into one PDF, which is either
' downloaded or published on the bus. The callback must store the chosen month in
' IDMesImp/NomeMesImp before printing, because the date-range helpers and the report header read
' those fields.
Imports System.IO
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarProfissionalDAL.DALDTOs
Imports InovarMais.Core.Extensions.Data

Public Class P065
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Read-only auto-property; the print methods assign its backing field _pdf with the merged PDF
    ''' bytes, so it holds the last generated document.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    ''' <summary>
    ''' When True the merged PDF is sent as a file download; when False it is published as an
    ''' ImprimeRelatorio message. Print(send) sets it only for one call.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Each button instance creates its own data-access service objects, used by the print methods
    ''' below.
    ''' </summary>
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoProf As New InovarProfissionalDAL.DAL.ProfessorWebServise

    ''' <summary>
    ''' Month chosen in the dialog (1–12); DaDataInicio/DaDataFim map it to a date range, and
    ''' NomeMesImp fills the report's "Mes" formula.
    ''' </summary>
    Private IDMesImp As Integer = 0
    Private NomeMesImp As String = ""

    Sub New(ByVal nomeMenu As String)
        MyBase.New()
        Me.NomeOriginalBotao = "P065"
        ' The visible label comes from EscolaService using the menu name and the report code,
        ' while the tooltip doubles as the long report name.
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P065")
        Me.ButtonToolTip = "Registo de Presenças"
        ' Wires the button click to the parameterless Print(), so clicks always use the default
        ' _send = True.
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

    Public Overridable ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Returns a new dictionary on every read with every ReportDataNeeded value mapped to False:
    ''' this report asks the host to preload none of that data.
    ''' </summary>
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(item) = False
            Next
            Return d
        End Get
    End Property

    ''' <summary>
    ''' Sets the delivery mode for this call only and restores the default True afterwards, so later
    ''' clicks download again.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Private Sub Print()
        ' Both the subject and the class must be chosen in the session; a zero in either stops
        ' with a warning before any dialog opens.
        If SessionHelper.GetFromSession().Report.FK_Disciplina = 0 Or SessionHelper.GetFromSession().Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a Turma/Disciplina.", "Impressões")
            Exit Sub
        End If

        'abrir form para escolher dados do relatório

        Dim DTMeses As New DataTable
        ' The school-year months table feeds the dialog's month picker; the selected month comes
        ' back through the callback.
        DTMeses = ServicoUtil.DaTabelaMesesLectivos()

        Dim formEscolherDados As New JEscolherDadosP066
        formEscolherDados.DT_Meses = DTMeses
        formEscolherDados.PopulateForm(SessionHelper.GetFromSession().Report.FK_Turma, SessionHelper.GetFromSession.Report.FK_Professor, False, False)
        'fazer um call back para imprimir
        formEscolherDados.PodeImprimir = AddressOf VerificaMapa065
        formEscolherDados.ShowDialog()

    End Sub

    ''' <summary>
    ''' Stores the month first, because DaDataInicio, DaDataFim and GeraMapa065 read these fields
    ''' later. The options are tested in order and only the first True one runs: blank register,
    ''' then register with lessons, then complete register. If none is True, nothing is printed.
    ''' </summary>
    Private Sub VerificaMapa065(IDProfessor As Integer, IDDisciplina As Integer, IDOfertaTurno As Integer, IDMes As Integer, NomeMes As String, ByVal SemRegistos As Boolean, ByVal ComRegistosManual As Boolean, ByVal ComRegistosCompleto As Boolean)
        IDMesImp = IDMes
        NomeMesImp = NomeMes
        Dim flag As Boolean = True

        ''sem registos

        If flag = SemRegistos Then
            ImprimeMapa065(False, IDDisciplina, IDProfessor, IDOfertaTurno)
        ElseIf flag = ComRegistosManual Then
            ImprimeMapa065(True, IDDisciplina, IDProfessor, IDOfertaTurno)
        ElseIf flag = ComRegistosCompleto Then
            ImprimeMapa065Completo(IDDisciplina, IDProfessor, IDOfertaTurno)
        End If

    End Sub

    ''' <summary>
    ''' ComAulas False gives one page with 12 empty lesson columns. ComAulas True fills the columns
    ''' from the month's summaries, 12 per page. Every page reuses the same student table fetched
    ''' once here, and "-1" leaves the TotalDadas formula as designed.
    ''' </summary>
    Private Sub ImprimeMapa065(ComAulas As Boolean, IDDisciplina As Integer, IDProfessor As Integer, IDOfertaTurno As Integer)
        Me.Cursor = Cursors.WaitCursor

        Dim DT_Final As New DataTable
        Dim NomeDisciplina As String = ""


        Dim IDTurma As Integer = SessionHelper.GetFromSession().Report.FK_Turma
        Dim NomeTurma As String = SessionHelper.GetFromSession().Report.Nome_Turma
        Dim AnoInicioFimCurso As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
        NomeDisciplina = (New InovarProfissionalDAL.DAL.Disciplina(IDDisciplina)).NomeExtenso

        ' Student rows for the register; the configuration flag decides whether they come back in
        ' alphabetical order.
        DT_Final = ServicoImpressoes.ImprimirMapa065(IDTurma, IDProfessor, IDDisciplina, IDOfertaTurno, ApplicationHelper.GetFromApplication.Config_profissional.OrdenarPautaAlfabeticamente)

        ' With no students there is nothing to render, so the cursor is restored and the method
        ' leaves early.
        If DT_Final.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem alunos para imprimir.", "Impressões")
            Exit Sub
        End If

        'get nome curso da turma
        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
        'fim get nome curso


        '---------------------------------opção 1 do relatório--------------------------------------
        Dim ListaMultiplosStreams As New List(Of Stream)
        If ComAulas Then
            Dim ListaAulas, ListaDias, ListaModulos As New List(Of String)

            Dim DataInicio As Date = DaDataInicio()
            Dim DataFim As Date = DaDataFim()
            Dim ListaIDOfertas As New List(Of Integer)
            ListaIDOfertas.Add(IDOfertaTurno)
            ' Summaries between the first and last day of the chosen month for the single
            ' offer/shift given by the dialog.
            Dim ListaSumarios As List(Of DTOSumariosAnteriores) = ServicoProf.DaListaSumariosWebComNumeroEModulo(DataInicio, DataFim, ListaIDOfertas, IDDisciplina, IDTurma, IDProfessor, ApplicationHelper.GetFromApplication.Config_profissional.ConfigOrdemNAturalModulos)
            Dim contador As Integer = 0

            For Each sum In ListaSumarios
                ' Each summary's Datas is split on '#': part 0 is the day, part 1 the lesson, part
                ' 2 the module, so each entry needs at least three parts.
                Dim DatasSeparadas() As String = Split(sum.Datas, "#")

                ListaAulas.Add(DatasSeparadas(1))
                ListaDias.Add(DatasSeparadas(0))
                ListaModulos.Add(DatasSeparadas(2))
                contador += 1
                ' Twelve summaries fill one page: the page is rendered and the three lists are
                ' cleared so the next summary starts a new page.
                If contador = 12 Then
                    'gera o pdf
                    Dim c As New P065_Registo_Presencas_SemNumMatric()
                    Dim stream As Stream = GeraMapa065(c, DT_Final, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFimCurso, NomeTurma, NomeDisciplina, "-1")

                    If stream IsNot Nothing Then ListaMultiplosStreams.Add(stream)

                    'new list
                    ListaAulas.Clear()
                    ListaDias.Clear()
                    ListaModulos.Clear()
                    contador = 0
                End If
            Next
            ' After the loop contador is 0–11, so this branch runs only for a partial last page;
            ' with zero summaries no page is made and the "no data" warning follows.
            If contador > 0 And contador < 12 Then

                ' Pads to at least 12 entries; e.g. contador 5 adds 8 items (5 to 12 inclusive),
                ' giving 13. GeraMapa065 reads only indexes 0–11, so the extra blank is never
                ' used.
                For i As Integer = contador To 12
                    ListaAulas.Add("")
                    ListaDias.Add("")
                    ListaModulos.Add("")
                Next

                Dim c As New P065_Registo_Presencas_SemNumMatric()
                Dim stream As Stream = GeraMapa065(c, DT_Final, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFimCurso, NomeTurma, NomeDisciplina, "-1")

                If stream IsNot Nothing Then ListaMultiplosStreams.Add(stream)

            End If
            '------------------------------------------------------------------
        Else
            Dim ListaAulas, ListaDias, ListaModulos As New List(Of String)

            ' Blank layout: exactly 12 empty columns so the register can be filled in by hand.
            For i As Integer = 1 To 12
                ListaAulas.Add("")
                ListaDias.Add("")
                ListaModulos.Add("")
            Next

            Dim c As New P065_Registo_Presencas_SemNumMatric()
            Dim stream As Stream = GeraMapa065(c, DT_Final, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFimCurso, NomeTurma, NomeDisciplina, "-1")
            If stream IsNot Nothing Then ListaMultiplosStreams.Add(stream)
        End If

        'send pdf
        If ListaMultiplosStreams.Count > 0 Then
            ' The per-page PDF streams are merged into one document in page order.
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, ListaMultiplosStreams, False)
            ' Delivery depends on _send: a direct download named Registo_Presencas.pdf, or a
            ' published message carrying the session id and the bytes.
            If _send Then SendFile(_pdf, "Registo_Presencas.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Registo_Presencas", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        Else
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir", "Impressões")
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Complete layout: for each page of 12 summaries the student table is fetched again with that
    ''' page's summary strings, so the Presenca1..Presenca12 columns belong to that page. The
    ''' running attendance count is then written into the NumMatricula column, which the report
    ''' shows as the student total.
    ''' </summary>
    Private Sub ImprimeMapa065Completo(IDDisciplina As Integer, IDProfessor As Integer, IDOfertaTurno As Integer)
        Me.Cursor = Cursors.WaitCursor

        Dim DT_Final As New DataTable
        Dim NomeDisciplina As String = ""

        Dim IDTurma As Integer = SessionHelper.GetFromSession().Report.FK_Turma
        Dim NomeTurma As String = SessionHelper.GetFromSession().Report.Nome_Turma
        Dim AnoInicioFimCurso As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
        NomeDisciplina = (New InovarProfissionalDAL.DAL.Disciplina(IDDisciplina)).NomeExtenso

        'get nome curso da turma
        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
        'fim get nome curso

        Dim ListaMultiplosStreams As New List(Of Stream)
        Dim ListaAulas, ListaDias, ListaModulos As New List(Of String)
        Dim ListaSumariosConcat As New List(Of String)

        Dim DataInicio As Date = DaDataInicio()
        Dim DataFim As Date = DaDataFim()

        Dim ListaIDOfertas As New List(Of Integer)
        ' With no specific offer/shift chosen, every offer id of the subject, class and teacher is
        ' gathered for the table query, and the summaries query gets a single 0 instead.
        If IDOfertaTurno = 0 Then
            ListaIDOfertas = ServicoCurso.DaListaIDOfertaTurnoDisciplinaComTurnos(IDDisciplina, IDTurma, IDProfessor)
        Else
            ListaIDOfertas.Add(IDOfertaTurno)
        End If


        ' Running count of "P" marks per NumProcesso across full pages, filled by
        ' PreenchePresencasAlunosAcumul.
        Dim DictTotaisPresencas As New Dictionary(Of Integer, Integer)

        Dim ListaSumariosWeb As List(Of DTOSumariosAnteriores) = ServicoProf.DaListaSumariosWebComNumeroEModulo(DataInicio, DataFim,
                                                                                                                 If(IDOfertaTurno = 0, New Integer() {0}.ToList(), ListaIDOfertas), IDDisciplina, IDTurma, IDProfessor,
                                                                                                                 ApplicationHelper.GetFromApplication.Config_profissional.ConfigOrdemNAturalModulos)
        Dim contador As Integer = 0

        'pag temporaria
        Dim ContadorPags As Integer = 0
        ' NumPags is the remainder (summaries on a partial last page), not a page count; 0 means
        ' the summaries fill whole pages exactly.
        Dim NumPags As Integer = ListaSumariosWeb.Count Mod 12
        ' Read only when NumPags is 0, so the division is exact there; e.g. 36 summaries give 3
        ' full pages.
        Dim TotalPagsSimuladas As Integer = ListaSumariosWeb.Count / 12

        For Each sum In ListaSumariosWeb
            Dim DatasSeparadas() As String = Split(sum.Datas, "#")

            ListaAulas.Add(DatasSeparadas(1))
            ListaDias.Add(DatasSeparadas(0))
            ListaModulos.Add(DatasSeparadas(2))
            ' The raw Datas strings for this page go to ImprimirMapa066A along with the date
            ' range.
            ListaSumariosConcat.Add(sum.Datas)
            contador += 1
            If contador = 12 Then
                DT_Final = ServicoImpressoes.ImprimirMapa066A(IDTurma, IDProfessor, IDDisciplina, IDOfertaTurno, ListaIDOfertas, DataInicio, DataFim, ListaSumariosConcat, IDOfertaTurno = 0,
                                                           ApplicationHelper.GetFromApplication.Config_profissional.OrdenarPautaAlfabeticamente)

                'Atualiza Tabela com nº de presenças
                If ListaSumariosWeb.Count <= 12 Then
                    UpdateTotalPresencasAlunos(DT_Final, Nothing, True)
                Else
                    PreenchePresencasAlunosAcumul(DT_Final, DictTotaisPresencas)
                    ContadorPags += 1
                    ' For an exact multiple of 12, the last full page is the final one. The
                    ' dictionary already includes this page, so SomarRegistoAtual is False to
                    ' avoid counting it twice; e.g. 24 summaries finish on page 2.
                    If NumPags = 0 AndAlso TotalPagsSimuladas = ContadorPags Then
                        UpdateTotalPresencasAlunos(DT_Final, DictTotaisPresencas, False)
                    End If

                End If
                '=====================================================================

                'gera o pdf
                Dim c As New P065A_Registo_Presencas_SemNumMatric()

                ' A single page shows the lesson count. On multi-page runs, full pages show an
                ' empty total, except the last page when there is no remainder page.
                Dim stream As Stream = GeraMapa065(c, DT_Final, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFimCurso, NomeTurma, NomeDisciplina, If(ListaSumariosWeb.Count <= 12 OrElse (NumPags = 0 AndAlso TotalPagsSimuladas = ContadorPags), CStr(ListaSumariosWeb.Count), ""))

                If stream IsNot Nothing Then ListaMultiplosStreams.Add(stream)

                'new list
                ListaAulas.Clear()
                ListaDias.Clear()
                ListaModulos.Clear()
                ListaSumariosConcat.Clear()
                contador = 0
            End If
        Next
        ' Partial last page, e.g. 30 summaries give pages of 12 and 12 plus this page of 6. Its
        ' table is not added to the dictionary; instead its marks are added to the accumulated
        ' value, so each student's total covers all 30 lessons.
        If contador > 0 And contador < 12 Then
            For i As Integer = contador To 12
                ListaAulas.Add("")
                ListaDias.Add("")
                ListaModulos.Add("")
                ListaSumariosConcat.Add("")
            Next

            DT_Final = ServicoImpressoes.ImprimirMapa066A(IDTurma, IDProfessor, IDDisciplina, IDOfertaTurno, ListaIDOfertas, DataInicio, DataFim, ListaSumariosConcat, IDOfertaTurno = 0,
                                                       ApplicationHelper.GetFromApplication.Config_profissional.OrdenarPautaAlfabeticamente)

            'Atualiza Tabela com nº de presenças
            UpdateTotalPresencasAlunos(DT_Final, DictTotaisPresencas, True)


            Dim c As New P065A_Registo_Presencas_SemNumMatric()

            Dim stream As Stream = GeraMapa065(c, DT_Final, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFimCurso, NomeTurma, NomeDisciplina, CStr(ListaSumariosWeb.Count))
            If stream IsNot Nothing Then ListaMultiplosStreams.Add(stream)

        End If

        'send pdf
        If ListaMultiplosStreams.Count > 0 Then
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, ListaMultiplosStreams, False)
            If _send Then SendFile(_pdf, "Registo_Presencas.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Registo_Presencas", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
        Else
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir", "Impressões")
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills a report document with the student table, the logo table for both subreports, and
    ''' header and column formulas, then exports it to a PDF stream. The document is disposed on
    ''' exit after the stream is exported, and ListaAulas/ListaDias/ListaModulos must each have at
    ''' least 12 entries.
    ''' </summary>
    Private Function GeraMapa065(crReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument, DT As DataTable, ListaAulas As List(Of String), ListaDias As List(Of String), ListaModulos As List(Of String),
                                 ByVal NomeCurso As String, ByVal AnoInicioFim As String, ByVal NomeTurma As String, ByVal Disciplina As String, ByVal TotalAulas As String) As Stream

        Dim stream As Stream = Nothing
        Using crReportDocument

            ' Main table first; subreport 0 (school/course header) and subreport 1 (licensing
            ' footer) both take the logos table.
            crReportDocument.Database.Tables(0).SetDataSource(DT)
            crReportDocument.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            crReportDocument.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)

            '------------------------DADOS DO RELATÓRIO-----------------------------
            'sub report dados curso
            crReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
            crReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            crReportDocument.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFim & "'"
            'main report
            crReportDocument.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoTexto & "'"
            crReportDocument.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            crReportDocument.DataDefinition.FormulaFields("Disciplina").Text = "'" & UtilsProfissional.FazTexto(Disciplina) & "'"

            crReportDocument.DataDefinition.FormulaFields("Mes").Text = "'" & NomeMesImp & "'"
            ' "-1" leaves TotalDadas untouched, while any other value, including "", overwrites
            ' it.
            If TotalAulas <> "-1" Then crReportDocument.DataDefinition.FormulaFields("TotalDadas").Text = "'" & TotalAulas & "'"

            ' Formula fields Aula1..Aula12, Dia1..Dia12 and Mod1..Mod12 map to list indexes 0..11.
            For i As Integer = 0 To 11
                crReportDocument.DataDefinition.FormulaFields("Aula" & (i + 1)).Text = "'" & ListaAulas(i) & "'"
                crReportDocument.DataDefinition.FormulaFields("Dia" & (i + 1)).Text = "'" & ListaDias(i) & "'"
                crReportDocument.DataDefinition.FormulaFields("Mod" & (i + 1)).Text = "'" & ListaModulos(i) & "'"
            Next

            '-----------------------------------------------------------------------------

            'sub report licenciamento
            crReportDocument.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P065'"
            crReportDocument.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            crReportDocument.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Assigned without quotes, so the formula receives the configuration value as-is
            ' rather than as a string literal.
            crReportDocument.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios & ""

            '------------------------------------------------------------

            stream = crReportDocument.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)

        End Using

        Return stream
    End Function

    ''' <summary>
    ''' Months 9–12 use AnoLectivoInteiro and months 1–8 use the next year, because the school year
    ''' spans two calendar years; e.g. month 3 with AnoLectivoInteiro Y gives "01-03-" followed by
    ''' Y+1. An unmatched month returns the default Date value.
    ''' </summary>
    Private Function DaDataInicio() As Date
        Dim DataInicio As Date = Nothing
        Select Case IDMesImp
            Case 9
                DataInicio = Utils.CDateMinha("01-09-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
            Case 10
                DataInicio = Utils.CDateMinha("01-10-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
            Case 11
                DataInicio = Utils.CDateMinha("01-11-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
            Case 12
                DataInicio = Utils.CDateMinha("01-12-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
            Case 1
                ' '+' binds tighter than '&', so the year is incremented numerically before it is
                ' joined to the text.
                DataInicio = Utils.CDateMinha("01-01-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 2
                DataInicio = Utils.CDateMinha("01-02-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 3
                DataInicio = Utils.CDateMinha("01-03-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 4
                DataInicio = Utils.CDateMinha("01-04-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 5
                DataInicio = Utils.CDateMinha("01-05-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 6
                DataInicio = Utils.CDateMinha("01-06-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 7
                DataInicio = Utils.CDateMinha("01-07-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 8
                DataInicio = Utils.CDateMinha("01-08-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
        End Select
        Return DataInicio
    End Function

    ''' <summary>
    ''' Last day of the chosen month, using the same year split as DaDataInicio; an unmatched month
    ''' returns the default Date value.
    ''' </summary>
    Private Function DaDataFim() As Date
        Dim DataInicio As Date = Nothing
        Select Case IDMesImp
            Case 9
                DataInicio = Utils.CDateMinha("30-09-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
            Case 10
                DataInicio = Utils.CDateMinha("31-10-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
            Case 11
                DataInicio = Utils.CDateMinha("30-11-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
            Case 12
                DataInicio = Utils.CDateMinha("31-12-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
            Case 1
                DataInicio = Utils.CDateMinha("31-01-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 2
                ' February ends the day before 1 March, which handles leap years without a fixed
                ' day count.
                DataInicio = DateAdd(DateInterval.Day, -1, Utils.CDateMinha("01-03-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 3
                DataInicio = Utils.CDateMinha("31-03-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 4
                DataInicio = Utils.CDateMinha("30-04-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 5
                DataInicio = Utils.CDateMinha("31-05-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 6
                DataInicio = Utils.CDateMinha("30-06-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 7
                DataInicio = Utils.CDateMinha("31-07-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
            Case 8
                DataInicio = Utils.CDateMinha("31-08-" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro + 1)
        End Select
        Return DataInicio
    End Function

    'atualiza o total de presenças do aluno
    Private Sub UpdateTotalPresencasAlunos(ByVal DTFinal As DataTable, ByVal dictTotaisAcumul As Dictionary(Of Integer, Integer), ByVal SomarRegistoAtual As Boolean)
        For Each dtrow As DataRow In DTFinal.Rows
            Dim Nprocesso As Integer = dtrow.Try("NumProcesso", 0)
            ' A missing or null column reads as "" and counts 0; only an exact "P" counts as
            ' present.
            Dim Dia1 = If(dtrow.Try(Of String)("Presenca1", "") = "P", 1, 0)
            Dim Dia2 = If(dtrow.Try(Of String)("Presenca2", "") = "P", 1, 0)
            Dim Dia3 = If(dtrow.Try(Of String)("Presenca3", "") = "P", 1, 0)
            Dim Dia4 = If(dtrow.Try(Of String)("Presenca4", "") = "P", 1, 0)
            Dim Dia5 = If(dtrow.Try(Of String)("Presenca5", "") = "P", 1, 0)
            Dim Dia6 = If(dtrow.Try(Of String)("Presenca6", "") = "P", 1, 0)
            Dim Dia7 = If(dtrow.Try(Of String)("Presenca7", "") = "P", 1, 0)
            Dim Dia8 = If(dtrow.Try(Of String)("Presenca8", "") = "P", 1, 0)
            Dim Dia9 = If(dtrow.Try(Of String)("Presenca9", "") = "P", 1, 0)
            Dim Dia10 = If(dtrow.Try(Of String)("Presenca10", "") = "P", 1, 0)
            Dim Dia11 = If(dtrow.Try(Of String)("Presenca11", "") = "P", 1, 0)
            Dim Dia12 = If(dtrow.Try(Of String)("Presenca12", "") = "P", 1, 0)

            Dim vtot As Integer = 0
            If dictTotaisAcumul IsNot Nothing AndAlso dictTotaisAcumul.ContainsKey(Nprocesso) Then vtot = dictTotaisAcumul(Nprocesso)

            If SomarRegistoAtual Then
                dtrow("NumMatricula") = vtot + (Dia1 + Dia2 + Dia3 + Dia4 + Dia5 + Dia6 + Dia7 + Dia8 + Dia9 + Dia10 + Dia11 + Dia12)
            Else
                dtrow("NumMatricula") = vtot
            End If

            ' Commits the edit so the row is not left marked as modified before the table is
            ' handed to the report.
            dtrow.AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' Adds each row's "P" count for this page to the dictionary under its NumProcesso, creating
    ''' the entry on first sight. It never writes to the table, and the dictionary must not be
    ''' Nothing.
    ''' </summary>
    Private Sub PreenchePresencasAlunosAcumul(ByVal DT As DataTable, ByVal dictTotaisAcumul As Dictionary(Of Integer, Integer))
        For Each thisrow As DataRow In DT.Rows
            Dim Nprocesso As Integer = thisrow.Try("NumProcesso", 0)
            Dim Dia1 = If(thisrow.Try(Of String)("Presenca1", "") = "P", 1, 0)
            Dim Dia2 = If(thisrow.Try(Of String)("Presenca2", "") = "P", 1, 0)
            Dim Dia3 = If(thisrow.Try(Of String)("Presenca3", "") = "P", 1, 0)
            Dim Dia4 = If(thisrow.Try(Of String)("Presenca4", "") = "P", 1, 0)
            Dim Dia5 = If(thisrow.Try(Of String)("Presenca5", "") = "P", 1, 0)
            Dim Dia6 = If(thisrow.Try(Of String)("Presenca6", "") = "P", 1, 0)
            Dim Dia7 = If(thisrow.Try(Of String)("Presenca7", "") = "P", 1, 0)
            Dim Dia8 = If(thisrow.Try(Of String)("Presenca8", "") = "P", 1, 0)
            Dim Dia9 = If(thisrow.Try(Of String)("Presenca9", "") = "P", 1, 0)
            Dim Dia10 = If(thisrow.Try(Of String)("Presenca10", "") = "P", 1, 0)
            Dim Dia11 = If(thisrow.Try(Of String)("Presenca11", "") = "P", 1, 0)
            Dim Dia12 = If(thisrow.Try(Of String)("Presenca12", "") = "P", 1, 0)

            Dim valor As Integer = (Dia1 + Dia2 + Dia3 + Dia4 + Dia5 + Dia6 + Dia7 + Dia8 + Dia9 + Dia10 + Dia11 + Dia12)

            If dictTotaisAcumul.ContainsKey(Nprocesso) Then
                dictTotaisAcumul(Nprocesso) += valor
            Else
                dictTotaisAcumul(Nprocesso) = valor
            End If
        Next

    End Sub

End Class
