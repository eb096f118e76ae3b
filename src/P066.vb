' Prints the P066 attendance register for the session's class and subject, covering one month of
' the school year. Print checks the report selection in the session and opens a month-selection
' dialog. The dialog's choice comes back through VerificaMapa066, which stores the month in fields
' and hands off to one of two page generators. Both generators split the month's lessons into
' pages of twelve columns and render each page through GeraMapa066 into a PDF stream. They then
' merge the streams and either download the file or publish it on the bus, depending on _send. The
' complete variant also writes running per-student presence totals into the NumMatricula column.
Option Explicit On
Option Strict On

Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarAlunos.EmbeddedResources
Imports Gizmox.WebGUI.Forms


Public Class P066
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Services"
    ''' <summary>
    ''' Builds a new dictionary on every read, mapping each ReportDataNeeded value to False, so no
    ''' kind of data is flagged as needed by this report.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value In System.Enum.GetValues(GetType(ReportDataNeeded))
                Dim data = CType(value, ReportDataNeeded)
                result(data) = False
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Overridable; this class returns a single level, ProfissionalPORTUTOR.
    ''' </summary>
    Public Overridable ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.ProfissionalPORTUTOR}
        End Get
    End Property

    ''' <summary>
    ''' Reuses the tooltip text set in the constructor as the long report name.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Reuses the button caption computed in the constructor as the short report name.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Chooses the delivery route for the merged PDF: True sends it as a download, False publishes
    ''' an ImprimeRelatorio message. Print(send) changes it for one call and then restores True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Last merged PDF, exposed through the PDF property; it stays Nothing until a print produces
    ''' at least one page.
    ''' </summary>
    Private _pdf As Byte()
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoProf As New InovarProfissionalDAL.DAL.ProfessorWebServise
    ''' <summary>
    ''' Month number (1 to 12) chosen in the dialog, written by VerificaMapa066 and read by
    ''' DaDataInicio and DaDataFim. While it is 0, both helpers return an unset Date.
    ''' </summary>
    Private IDMesImp As Integer = 0
    ''' <summary>
    ''' Month name written into the Mes formula field of every page.
    ''' </summary>
    Private NomeMesImp As String = ""
#End Region

    ''' <summary>
    ''' The caption comes from EscolaService, given the menu name and the P066 code. The private
    ''' Print is registered as the click action.
    ''' </summary>
    Public Sub New(_nomeMenu As String)
        NomeOriginalBotao = "P066"
        ButtonText = DirectCast(New InovarProfissionalDAL.DAL.EscolaService, InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(_nomeMenu, NomeOriginalBotao, "P066")
        ButtonToolTip = "Registo de Presenças por Turno"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Overrides the delivery route for one call, then puts the default back once the private Print
    ''' returns.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Entry point for the click action and for Print(send). It shows the dialog and leaves the
    ''' actual printing to the PodeImprimir callback.
    ''' </summary>
    Private Sub Print()

        ' Both a subject and a class must be selected in the session's report settings. Or
        ' evaluates both sides, so both properties are read even when the first check already
        ' fails.
        If SessionHelper.GetFromSession.Report.FK_Disciplina = 0 Or SessionHelper.GetFromSession.Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a Turma/Disciplina.", "Impressões")
            Exit Sub
        End If

        Dim DTMeses As New DataTable
        DTMeses = ServicoUtil.DaTabelaMesesLectivos()

        ' The dialog gets the school-year months table to choose from.
        Dim Form As New JEscolherDadosP066 With {.DT_Meses = DTMeses}
        Form.PopulateForm(SessionHelper.GetFromSession.Report.FK_Turma, SessionHelper.GetFromSession.Report.FK_Professor, False, False)
        ' The dialog calls VerificaMapa066 with its choices when the user confirms.
        Form.PodeImprimir = AddressOf VerificaMapa066
        DirectCast(Form, Gizmox.WebGUI.Forms.Form).ShowDialog()

    End Sub

#Region "Mapa 066"

    ''' <summary>
    ''' Select Case True runs the first flag that is set, in the order SemRegistos,
    ''' ComRegistosManual, ComRegistosCompleto. If no flag is set, nothing is printed. The month is
    ''' stored before dispatch because the date helpers read it from the fields.
    ''' </summary>
    Private Sub VerificaMapa066(IDProfessor As Integer, IDDisciplina As Integer, IDOfertaTurno As Integer, IDMes As Integer,
                                NomeMes As String, SemRegistos As Boolean, ComRegistosManual As Boolean, ComRegistosCompleto As Boolean)

        IDMesImp = IDMes
        NomeMesImp = NomeMes

        Select Case True
            Case SemRegistos
                ImprimeMapa066(False, IDDisciplina, IDProfessor)
            Case ComRegistosManual
                ImprimeMapa066(True, IDDisciplina, IDProfessor)
            Case ComRegistosCompleto
                ImprimeMapa066Completo(IDDisciplina, IDProfessor, IDOfertaTurno)
        End Select

    End Sub

    ''' <summary>
    ''' Prints the simple register, with one row per student taken from ImprimirMapa065. With
    ''' ComAulas False it prints one page of twelve blank lesson columns. With ComAulas True it
    ''' prints the month's lessons in pages of twelve. Every page passes "-1" as TotalAulas, so the
    ''' TotalDadas field is never set here.
    ''' </summary>
    Private Sub ImprimeMapa066(ComAulas As Boolean, IDDisciplina As Integer, IDProfessor As Integer)

        Me.Cursor = Cursors.WaitCursor

        Dim Dt As New DataTable
        Dim NomeDisciplinaSigla As String = ""
        Dim IDTurma As Integer = SessionHelper.GetFromSession.Report.FK_Turma
        Dim NomeTurma As String = SessionHelper.GetFromSession.Report.Nome_Turma
        Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)

        NomeDisciplinaSigla = New InovarProfissionalDAL.DAL.Disciplina(IDDisciplina).NomeExtenso

        Dt = ServicoImpressoes.ImprimirMapa065(IDTurma, IDProfessor, IDDisciplina, 0, ApplicationHelper.GetFromApplication().Config_profissional.OrdenarPautaAlfabeticamente)
        ' With no students there is nothing to print, so the cursor is reset before the early
        ' exit.
        If Dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem alunos para imprimir.", "Impressões")
            Exit Sub
        End If

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Dim ListaPDFs As New List(Of IO.Stream)

        If ComAulas = True Then

            Dim ListaAulas As New List(Of String)
            Dim ListaDias As New List(Of String)
            Dim ListaModulos As New List(Of String)

            ' The month bounds come from IDMesImp, which VerificaMapa066 sets before calling here.
            Dim DtInicio As Date = DaDataInicio()
            Dim DtFim As Date = DaDataFim()

            Dim ListIDOfertaTurnoDisciplina As List(Of Integer) = ServicoCurso.DaListaIDOfertaTurnoDisciplinaComTurnos(IDDisciplina, IDTurma, IDProfessor)
            Dim ListAulas As List(Of DTOSumariosAnteriores) = ServicoProf.DaListaSumariosWebComNumeroEModulo(DtInicio, DtFim, ListIDOfertaTurnoDisciplina, IDDisciplina, IDTurma, IDProfessor, ApplicationHelper.GetFromApplication().Config_profissional.ConfigOrdemNAturalModulos)

            Dim Cont As Integer = 0
            For Each Aula In ListAulas

                ' Each summary's Datas is a "#"-separated string: field 0 is the day, field 1 the
                ' lesson and field 2 the module. A value with fewer than three fields makes the
                ' indexing throw.
                Dim Data As String() = Split(Aula.Datas, "#")
                ListaAulas.Add(Data(1))
                ListaDias.Add(Data(0))
                ListaModulos.Add(Data(2))

                Cont += 1
                ' A page is rendered every twelve lessons and the lists are cleared for the next
                ' page. With 27 lessons, pages are rendered at lessons 12 and 24, leaving Cont at
                ' 3 for the partial page below.
                If Cont = 12 Then
                    Dim Report = New P066_Registo_Presencas_Turno_SemNumMatric()
                    Dim pdf As IO.Stream = GeraMapa066(Report, Dt, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFim, NomeTurma, NomeDisciplinaSigla, "-1")
                    If pdf IsNot Nothing Then ListaPDFs.Add(pdf)
                    ListaAulas.Clear()
                    ListaDias.Clear()
                    ListaModulos.Clear()
                    Cont = 0
                End If

            Next

            ' Cont is reset whenever it reaches 12, so after the loop this test amounts to Cont >
            ' 0.
            If Cont > 0 And Cont < 12 Then

                ' Pads the last page with blank columns. The loop runs from Cont to 12 inclusive,
                ' so Cont = 3 adds 10 blanks and gives 13 entries; GeraMapa066 reads only the
                ' first twelve.
                For I As Integer = Cont To 12 Step 1
                    ListaAulas.Add("")
                    ListaDias.Add("")
                    ListaModulos.Add("")
                Next

                Dim Report = New P066_Registo_Presencas_Turno_SemNumMatric()
                Dim pdf As IO.Stream = GeraMapa066(Report, Dt, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFim, NomeTurma, NomeDisciplinaSigla, "-1")
                If pdf IsNot Nothing Then ListaPDFs.Add(pdf)

            End If

        Else

            ' Template with no lessons: exactly twelve blank columns, so GeraMapa066 can index 0
            ' to 11.
            Dim ListaAulas As New List(Of String)
            Dim ListaDias As New List(Of String)
            Dim ListaModulos As New List(Of String)

            For I As Integer = 1 To 12 Step 1
                ListaAulas.Add("")
                ListaDias.Add("")
                ListaModulos.Add("")
            Next

            Dim Report = New P066_Registo_Presencas_Turno_SemNumMatric()
            Dim pdf As IO.Stream = GeraMapa066(Report, Dt, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFim, NomeTurma, NomeDisciplinaSigla, "-1")
            If pdf IsNot Nothing Then ListaPDFs.Add(pdf)

        End If

        ' When ComAulas is True and the month has no lessons, no page is rendered and this branch
        ' shows the no-data warning instead.
        If ListaPDFs.Count > 0 Then

            _pdf = Utils.JuntarVariosPDFsNumSo(Me, ListaPDFs, False)
            If _send Then MyBase.SendFile(_pdf, "Registo_Presencas_Turno.pdf", InovarMais.Core.[Shared].DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Registo_Presencas_Turno", ".pdf", InovarMais.Core.[Shared].DownloadContentType.PDF))

        Else
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir", "Impressões")
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Prints the complete register, fetching student rows and presences per page through
    ''' ImprimirMapa066A. On each page NumMatricula holds presence totals. On the final page they
    ''' are running totals, so the last page shows each student's count for the whole month.
    ''' </summary>
    Private Sub ImprimeMapa066Completo(IDDisciplina As Integer, IDProfessor As Integer, IDOfertaTurno As Integer)

        Me.Cursor = Cursors.WaitCursor

        Dim Dt As New DataTable
        Dim NomeDisciplinaSigla As String = ""
        Dim IDTurma As Integer = SessionHelper.GetFromSession.Report.FK_Turma
        Dim NomeTurma As String = SessionHelper.GetFromSession.Report.Nome_Turma
        Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)

        NomeDisciplinaSigla = New InovarProfissionalDAL.DAL.Disciplina(IDDisciplina).NomeExtenso

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Dim ListaPDFs As New List(Of IO.Stream)

        Dim ListaAulas As New List(Of String)
        Dim ListaDias As New List(Of String)
        Dim ListaModulos As New List(Of String)
        Dim ListaDiasModulos As New List(Of String)

        Dim DtInicio As Date = DaDataInicio()
        Dim DtFim As Date = DaDataFim()

        Dim ListIDOfertaTurnoDisciplina As List(Of Integer) = ServicoCurso.DaListaIDOfertaTurnoDisciplinaComTurnos(IDDisciplina, IDTurma, IDProfessor)
        ' When IDOfertaTurno is 0, the lesson query gets a list holding only 0 instead of the
        ' subject's turn list. The same condition is passed to ImprimirMapa066A as a Boolean.
        Dim ListAulas As List(Of DTOSumariosAnteriores) = ServicoProf.DaListaSumariosWebComNumeroEModulo(DtInicio, DtFim, If(IDOfertaTurno = 0,
                                                                                                                             (New Integer() {0}).ToList(),
                                                                                                                             ListIDOfertaTurnoDisciplina), IDDisciplina, IDTurma, IDProfessor, ApplicationHelper.GetFromApplication().Config_profissional.ConfigOrdemNAturalModulos)
        Dim Cont As Integer = 0
        Dim ContFolhas As Integer = 0
        ' NrFolhas is the remainder of lessons per twelve, not a page count. NrFolhasEfetivo is
        ' the number of full pages whenever that remainder is 0. With 24 lessons they are 0 and 2,
        ' so the second full page is the last page.
        Dim NrFolhas As Integer = CInt(ListAulas.Count Mod 12)
        Dim NrFolhasEfetivo As Integer = CInt(ListAulas.Count / 12)
        ' Running presence count per student number, summed over the full pages already processed.
        Dim DictTotaisPresencasAcumul As New Dictionary(Of Integer, Integer)
        For Each Aula In ListAulas

            Dim Data As String() = Split(Aula.Datas, "#")
            ListaAulas.Add(Data(1))
            ListaDias.Add(Data(0))
            ListaModulos.Add(Data(2))
            ' The raw Datas strings for the page are passed to ImprimirMapa066A so it can return
            ' presences for exactly these lessons.
            ListaDiasModulos.Add(Aula.Datas)

            Cont += 1
            If Cont = 12 Then
                Dt = ServicoImpressoes.ImprimirMapa066A(IDTurma, IDProfessor, IDDisciplina, 0, ListIDOfertaTurnoDisciplina, DtInicio, DtFim, ListaDiasModulos, IDOfertaTurno = 0, ApplicationHelper.GetFromApplication().Config_profissional.OrdenarPautaAlfabeticamente)
                ' When the whole month fits on one page, the page's own presences are the total.
                ' Otherwise the page is first added to the running counts.
                If ListAulas.Count <= 12 Then
                    UpdateTotalPresencasAlunos(Dt, Nothing, True)
                Else
                    PreenchePresencasAlunosAcumul(Dt, DictTotaisPresencasAcumul)
                    ContFolhas += 1
                    ' On the last full page with no partial page after it, the running counts
                    ' already include this page, so SomarRegistoAtual is False to avoid counting
                    ' it twice. Earlier full pages keep the NumMatricula values returned by the
                    ' query.
                    If NrFolhas = 0 AndAlso NrFolhasEfetivo = ContFolhas Then
                        UpdateTotalPresencasAlunos(Dt, DictTotaisPresencasAcumul, False)
                    End If
                End If

                Dim Report = New P066A_Registo_Presencas_Turno_SemNumMatric()
                ' TotalDadas shows the month's lesson count (ListAulas, not the page list) when
                ' the month fits on one page, and on the last full page when no partial page
                ' follows. Other full pages of a longer month get an empty value.
                Dim pdf As IO.Stream = GeraMapa066(Report, Dt, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFim, NomeTurma, NomeDisciplinaSigla, If(ListAulas.Count <= 12 OrElse (NrFolhas = 0 AndAlso NrFolhasEfetivo = ContFolhas), CStr(ListAulas.Count), ""))
                If pdf IsNot Nothing Then ListaPDFs.Add(pdf)
                ListaAulas.Clear()
                ListaDias.Clear()
                ListaModulos.Clear()
                ListaDiasModulos.Clear()
                Cont = 0
            End If

        Next

        ' Runs when lessons are left over after the last full page, or when the month has fewer
        ' than twelve lessons.
        If Cont > 0 And Cont < 12 Then

            For I As Integer = Cont To 12 Step 1
                ListaAulas.Add("")
                ListaDias.Add("")
                ListaModulos.Add("")
                ' Padding keeps the "#"-separated format but with all fields empty, so the query
                ' receives one entry per column.
                ListaDiasModulos.Add("#####")
            Next

            Dt = ServicoImpressoes.ImprimirMapa066A(IDTurma, IDProfessor, IDDisciplina, 0, ListIDOfertaTurnoDisciplina, DtInicio, DtFim, ListaDiasModulos, IDOfertaTurno = 0, ApplicationHelper.GetFromApplication().Config_profissional.OrdenarPautaAlfabeticamente)
            ' The final total is the running count from earlier pages plus this page. With 27
            ' lessons, that is pages 1 and 2 accumulated, plus page 3's presences. With fewer than
            ' twelve lessons the dictionary is empty and only the page counts.
            UpdateTotalPresencasAlunos(Dt, DictTotaisPresencasAcumul, True)
            Dim Report = New P066A_Registo_Presencas_Turno_SemNumMatric()
            ' Here ListAulas.Count is the whole month's lesson count, not the number on this page.
            Dim pdf As IO.Stream = GeraMapa066(Report, Dt, ListaAulas, ListaDias, ListaModulos, NomeCurso, AnoInicioFim, NomeTurma, NomeDisciplinaSigla, CStr(ListAulas.Count))
            If pdf IsNot Nothing Then ListaPDFs.Add(pdf)

        End If

        If ListaPDFs.Count > 0 Then

            _pdf = Utils.JuntarVariosPDFsNumSo(Me, ListaPDFs, False)
            If _send Then MyBase.SendFile(_pdf, "Registo_Presencas_Turno.pdf", InovarMais.Core.[Shared].DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Registo_Presencas_Turno", ".pdf", InovarMais.Core.[Shared].DownloadContentType.PDF))

        Else
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir", "Impressões")
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns the first day of the chosen month. Months 9 to 12 fall in the school year's starting
    ''' year and months 1 to 8 in the following year. With starting year Y, month 2 gives "01-02-"
    ''' followed by Y+1, parsed by Utils.CDateMinha. Any other month value returns an unset Date.
    ''' </summary>
    Private Function DaDataInicio() As Date

        Dim DT As Date = Nothing
        Select Case IDMesImp
            Case 9
                DT = Utils.CDateMinha("01-09-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
            Case 10
                DT = Utils.CDateMinha("01-10-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
            Case 11
                DT = Utils.CDateMinha("01-11-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
            Case 12
                DT = Utils.CDateMinha("01-12-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
            Case 1
                DT = Utils.CDateMinha("01-01-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 2
                DT = Utils.CDateMinha("01-02-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 3
                DT = Utils.CDateMinha("01-03-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 4
                DT = Utils.CDateMinha("01-04-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 5
                DT = Utils.CDateMinha("01-05-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 6
                DT = Utils.CDateMinha("01-06-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 7
                DT = Utils.CDateMinha("01-07-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 8
                DT = Utils.CDateMinha("01-08-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
        End Select

        Return DT

    End Function

    ''' <summary>
    ''' Returns the last day of the chosen month, using the same year rule as DaDataInicio.
    ''' </summary>
    Private Function DaDataFim() As Date

        Dim DT As Date = Nothing
        Select Case IDMesImp
            Case 9
                DT = Utils.CDateMinha("30-09-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
            Case 10
                DT = Utils.CDateMinha("31-10-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
            Case 11
                DT = Utils.CDateMinha("30-11-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
            Case 12
                DT = Utils.CDateMinha("31-12-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
            Case 1
                DT = Utils.CDateMinha("31-01-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 2
                ' February's end is taken as the day before 1 March, which gives the 28th or the
                ' 29th depending on leap years.
                DT = DateAdd(DateInterval.Day, -1, Utils.CDateMinha("01-03-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1)))
            Case 3
                DT = Utils.CDateMinha("31-03-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 4
                DT = Utils.CDateMinha("30-04-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 5
                DT = Utils.CDateMinha("31-05-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 6
                DT = Utils.CDateMinha("30-06-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 7
                DT = Utils.CDateMinha("31-07-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
            Case 8
                DT = Utils.CDateMinha("31-08-" & (SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1))
        End Select

        Return DT

    End Function

#End Region

#Region "Mapa 066 Datasets"

    ''' <summary>
    ''' Fills one page of the Crystal report and exports it as a PDF stream. The Using block
    ''' disposes the report document it is given, so callers create a new one for each page.
    ''' ListaAulas, ListaDias and ListaModulos must each hold at least twelve entries.
    ''' </summary>
    Private Function GeraMapa066(crReportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument,
                               DT As DataTable, ListaAulas As List(Of String), ListaDias As List(Of String), ListaModulos As List(Of String),
                               NomeCurso As String, AnoInicioFim As String, NomeTurma As String, Disciplina As String, TotalAulas As String) As IO.Stream

        ' The return value starts as Nothing and is replaced only by the exported stream.
        GeraMapa066 = Nothing
        Using crReportDocument

            crReportDocument.Database.Tables(0).SetDataSource(DT)
            ' Both subreports, header and footer, use the school's logo table as their data
            ' source.
            crReportDocument.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)
            crReportDocument.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)

            'TOP SUBREPORT
            crReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Escola_Profissional.NomeImpressao) & "'"
            ' Text values become quoted formula literals, with single quotes doubled so names
            ' containing apostrophes do not break the formula.
            crReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & Replace(NomeCurso, "'", "''") & "'"
            crReportDocument.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFim & "'"

            crReportDocument.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"
            crReportDocument.DataDefinition.FormulaFields("NomeTurma").Text = "'" & Replace(NomeTurma, "'", "''") & "'"
            crReportDocument.DataDefinition.FormulaFields("Disciplina").Text = "'" & Replace(Disciplina, "'", "''") & "'"
            crReportDocument.DataDefinition.FormulaFields("Mes").Text = "'" & NomeMesImp & "'"

            ' "-1" is the marker for leaving the template's TotalDadas formula unchanged.
            If TotalAulas <> "-1" Then crReportDocument.DataDefinition.FormulaFields("TotalDadas").Text = "'" & TotalAulas & "'"

            ' Twelve lesson columns per page, numbered 1 to 12 in the formula names.
            For I As Integer = 0 To 11 Step 1
                crReportDocument.DataDefinition.FormulaFields("Aula" & CStr(I + 1)).Text = "'" & ListaAulas(I) & "'"
                crReportDocument.DataDefinition.FormulaFields("Dia" & CStr(I + 1)).Text = "'" & ListaDias(I) & "'"
                crReportDocument.DataDefinition.FormulaFields("Mod" & CStr(I + 1)).Text = "'" & ListaModulos(I) & "'"
            Next

            'BOTTOM SUBREPORT
            crReportDocument.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P066'"
            crReportDocument.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios) & "'"
            crReportDocument.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Set without quotes, so the formula receives the value's text as an expression rather
            ' than a string literal.
            crReportDocument.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.GetFromApplication().Config_profissional.MostraLicencaNosRelatorios & ""

            GeraMapa066 = crReportDocument.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat)

        End Using

    End Function

    ''' <summary>
    ''' Writes presence totals into NumMatricula for each row. A column counts as present only when
    ''' its value is exactly "P"; missing or other values count 0. The running count comes from
    ''' dictTotaisAcumul, which may be Nothing, and the page's own twelve columns are added only
    ''' when SomarRegistoAtual is True.
    ''' </summary>
    Private Sub UpdateTotalPresencasAlunos(DTFinal As DataTable, dictTotaisAcumul As Dictionary(Of Integer, Integer), SomarRegistoAtual As Boolean)

        For Each Reg As DataRow In DTFinal.Rows

            ' The student number is the key into the running counts. A missing value becomes 0, so
            ' all such rows share one key.
            Dim IDAluno As Integer = Reg.Try("NumProcesso", 0)

            Dim P1 As Integer = CInt(If(Reg.Try(Of String)("Presenca1", "") <> "P", 0, 1))
            Dim P2 As Integer = CInt(If(Reg.Try(Of String)("Presenca2", "") <> "P", 0, 1))
            Dim P3 As Integer = CInt(If(Reg.Try(Of String)("Presenca3", "") <> "P", 0, 1))
            Dim P4 As Integer = CInt(If(Reg.Try(Of String)("Presenca4", "") <> "P", 0, 1))
            Dim P5 As Integer = CInt(If(Reg.Try(Of String)("Presenca5", "") <> "P", 0, 1))
            Dim P6 As Integer = CInt(If(Reg.Try(Of String)("Presenca6", "") <> "P", 0, 1))
            Dim P7 As Integer = CInt(If(Reg.Try(Of String)("Presenca7", "") <> "P", 0, 1))
            Dim P8 As Integer = CInt(If(Reg.Try(Of String)("Presenca8", "") <> "P", 0, 1))
            Dim P9 As Integer = CInt(If(Reg.Try(Of String)("Presenca9", "") <> "P", 0, 1))
            Dim P10 As Integer = CInt(If(Reg.Try(Of String)("Presenca10", "") <> "P", 0, 1))
            Dim P11 As Integer = CInt(If(Reg.Try(Of String)("Presenca11", "") <> "P", 0, 1))
            Dim P12 As Integer = CInt(If(Reg.Try(Of String)("Presenca12", "") <> "P", 0, 1))

            Dim TotalPresencas As Integer = 0
            If dictTotaisAcumul IsNot Nothing AndAlso dictTotaisAcumul.ContainsKey(IDAluno) Then TotalPresencas = dictTotaisAcumul(IDAluno)

            If SomarRegistoAtual = True Then
                Reg("NumMatricula") = TotalPresencas +
                           (P1 + P2 + P3 + P4 + P5 + P6 + P7 + P8 + P9 + P10 + P11 + P12)
            Else
                Reg("NumMatricula") = TotalPresencas
            End If
            ' Marks the row unchanged after the edit, so the table passed to the report shows no
            ' pending modification.
            Reg.AcceptChanges()

        Next

    End Sub

    ''' <summary>
    ''' Adds each row's count of "P" presences on this page to the running count for its student,
    ''' creating the entry the first time a student appears. dictTotaisAcumul must not be Nothing.
    ''' </summary>
    Private Sub PreenchePresencasAlunosAcumul(DT As DataTable, dictTotaisAcumul As Dictionary(Of Integer, Integer))

        For Each Reg As DataRow In DT.Rows

            Dim IDAluno As Integer = Reg.Try("NumProcesso", 0)
            Dim P1 As Integer = CInt(If(Reg.Try(Of String)("Presenca1", "") <> "P", 0, 1))
            Dim P2 As Integer = CInt(If(Reg.Try(Of String)("Presenca2", "") <> "P", 0, 1))
            Dim P3 As Integer = CInt(If(Reg.Try(Of String)("Presenca3", "") <> "P", 0, 1))
            Dim P4 As Integer = CInt(If(Reg.Try(Of String)("Presenca4", "") <> "P", 0, 1))
            Dim P5 As Integer = CInt(If(Reg.Try(Of String)("Presenca5", "") <> "P", 0, 1))
            Dim P6 As Integer = CInt(If(Reg.Try(Of String)("Presenca6", "") <> "P", 0, 1))
            Dim P7 As Integer = CInt(If(Reg.Try(Of String)("Presenca7", "") <> "P", 0, 1))
            Dim P8 As Integer = CInt(If(Reg.Try(Of String)("Presenca8", "") <> "P", 0, 1))
            Dim P9 As Integer = CInt(If(Reg.Try(Of String)("Presenca9", "") <> "P", 0, 1))
            Dim P10 As Integer = CInt(If(Reg.Try(Of String)("Presenca10", "") <> "P", 0, 1))
            Dim P11 As Integer = CInt(If(Reg.Try(Of String)("Presenca11", "") <> "P", 0, 1))
            Dim P12 As Integer = CInt(If(Reg.Try(Of String)("Presenca12", "") <> "P", 0, 1))

            Dim total As Integer = P1 + P2 + P3 + P4 + P5 + P6 + P7 + P8 + P9 + P10 + P11 + P12

            If dictTotaisAcumul.ContainsKey(IDAluno) Then
                dictTotaisAcumul(IDAluno) += total
            Else
                dictTotaisAcumul(IDAluno) = total
            End If

        Next

    End Sub

#End Region

End Class
