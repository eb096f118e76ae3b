' Builds a PDF attendance sheet for the class chosen in the session, one page per day for each
' group of twelve lesson periods. Print checks for a class and opens a date-range dialog whose
' callback, ImprimeMapa065b, copies school, class and configuration values into fields and loads
' the usable lesson periods. ImprimeMapa065b then hands AbreProgress and MostraResultados to an
' ASyncTask. AbreProgress walks each day, fetches a DataTable per page, writes each student's
' running presence count into it and adds the page through GeraMapa065b. MostraResultados
' publishes every added page as one PDF and keeps the bytes for the PDF property.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques.Extensions
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarMais.Core.Shared
Imports Relatorios.Profissional.P65B
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data

Public Class P065b
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    ''' <summary>
    ''' Passed to PublishWithFileName in MostraResultados; stays True unless Print(send) sets it
    ''' first.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds the published bytes; it is Nothing until MostraResultados has run.
    ''' </summary>
    Private _pdf() As Byte
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoCurso As New CursoService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Dim ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Dim ServicoProf As New ProfessorWebServise
    Dim ServicoAnoLet As New InovarProfissionalDAL.DAL.AnoLectivoService

    ''' <summary>
    ''' These fields are filled by ImprimeMapa065b and only read later by AbreProgress and
    ''' GeraMapa065b, so the dialog callback must run before the task.
    ''' </summary>
    Dim _IDTurma As Integer = 0, _NomeTurma As String = "", _AnoInicioFim As String = "", _NomeCurso As String = ""
    Dim _DataInicio As DateTime

    Dim _DataFim As DateTime

    Dim _IDDaEscola As Integer = 0
    ''' <summary>
    ''' Holds only the periods with a real start time, in the order DaListaTemposLectivos returned
    ''' them; this order decides which page and column each period lands on.
    ''' </summary>
    Dim _LTempos As New List(Of DTOTemposLectivos)
    Dim _LogotiposRelatoriosDataTable As New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False
    Dim _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' Passed to ImprimirMapa065b for every page, so row order is the same on all pages.
    ''' </summary>
    Dim _OrdenarPautaAlfabeticamente As Boolean = False
    Dim _Nif As String
    Dim su As New GLOBAL_.UtilService
    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P065b"
        ' The visible caption comes from EscolaService using the menu name, while
        ' NomeOriginalBotao keeps the fixed code.
        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P065b")
        ButtonToolTip = "Registo de Presenças (com Tempos)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get

    End Property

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

    Public Overridable ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Builds a new dictionary on each read that maps every ReportDataNeeded value to False.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim x As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each d As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                x(d) = False
            Next

            Return x
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag before running the same dialog flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()
        ' Without a class there is nothing to print, so the user is warned and no dialog opens.
        If SessionHelper.GetFromSession.Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a turma.", "Impressões")
            Exit Sub
        End If

        SessionHelper.GetFromSession()

        Dim frm As New JEscolherIntervaloDatasProfissional
        frm.MostraOpcaoWord = False
        ' The dialog is bounded by the start of the first period and the end of the third period
        ' of the current school year.
        frm.Data_Minima = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInicio1Periodo.Date
        frm.Data_Maxima = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoFim3Periodo.Date
        frm.PopulateForm(Date.Now, False, False, False)

        ' The dialog calls ImprimeMapa065b with the chosen range; nothing is printed if it is
        ' closed without confirming.
        frm.PodeImprimir = AddressOf ImprimeMapa065b
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Only DataInicio and DataFim are used here. The other dialog flags do not change the output.
    ''' </summary>
    Private Sub ImprimeMapa065b(DataInicio As DateTime, DataFim As DateTime, ImpWord As Boolean, MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean, TodasDisciplinasCurso As Boolean)
        _IDTurma = SessionHelper.GetFromSession.Report.FK_Turma
        _NomeTurma = SessionHelper.GetFromSession.Report.Nome_Turma
        _AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(_IDTurma)
        _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)

        _IDDaEscola = ApplicationHelper.GetFromApplication.Escola.ID
        _LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios
        _OrdenarPautaAlfabeticamente = ApplicationHelper.GetFromApplication.Config_profissional.OrdenarPautaAlfabeticamente
        _Nif = ApplicationHelper.GetFromApplication.Escola_Profissional.NIF

        ' Dropping the time part makes the day loop in AbreProgress count whole calendar days.
        _DataInicio = DataInicio.Date
        _DataFim = DataFim.Date

        'Datatable com os tempos lectivos do ano lectivo atual (ona matéria 40 devem existir no MOE)
        Dim PKAnoLectivo As Integer = ServicoAnoLet.DaPKAnoLectivoActivo(_IDDaEscola)

        Dim DTTempos = ServicoAnoLet.DaListaTemposLectivos(PKAnoLectivo, _IDTurma, "P065b » ImprimeMapa065b")
        ' Periods whose HoraInicio is "", ":" or "  :  " have no usable time and are left out of
        ' every page.
        _LTempos = (From x In DTTempos
                    Where ({"", ":", "  :  "}.Contains(x.HoraInicio) = False) Select x).ToList

        ' MostraResultados publishes the pages that AbreProgress adds, so it depends on
        ' AbreProgress having finished.
        Dim _task As New ASyncTask(300, "", Nothing)
        _task.Run(AddressOf AbreProgress, AddressOf MostraResultados)
    End Sub

    Private Sub AbreProgress()
        Dim Datas As String()
        Dim DataInicio As Date = _DataInicio.Date
        ' The range is inclusive: from the 1st to the 3rd, DateDiff gives 2, so x runs 0, 1, 2 and
        ' covers three days.
        For x As Integer = 0 To CInt(DateDiff(DateInterval.Day, _DataInicio.Date, _DataFim.Date))
            Dim LDisciplina As New List(Of String)
            Dim LDisciplinas As New List(Of String)
            Dim LTurmas As New List(Of String)
            Dim LDatas As New List(Of String)
            ' Declared inside the day loop, so presence totals start again each day and only build
            ' up across the pages of that same day.
            Dim TotalPresencasAlunos As New Dictionary(Of Integer, Integer)
            Dim dtOriginal As New DataTable
            DataInicio = DateAdd(DateInterval.Day, x, _DataInicio.Date)
            If DataInicio.Date > _DataFim.Date Then Exit Sub
            ' Fetches only the summaries for this one day and class; their Datas strings become
            ' LDatas for every page of the day.
            Dim SumariosAnteriores = ServicoProf.DaListaSumariosWebComTempoLetivo(DataInicio, DataInicio, _IDTurma)
            Dim g = 0, ii = 0
            Dim DictTemposLectivos As New Dictionary(Of Integer, List(Of DTOTemposLectivos))
            Dim LTemposAux As New List(Of DTOTemposLectivos)
            ' Splits the periods into chunks of twelve. With 25 periods, keys 0 and 1 hold twelve
            ' each. Each chunk is stored under key ii before LTemposAux is cleared and reused. The
            ' 25th period starts a new chunk.
            For Each _Tempo In _LTempos
                If g < 12 Then
                    LTemposAux.Add(_Tempo)
                    g += 1
                Else
                    DictTemposLectivos.Add(ii, LTemposAux.Clone(Of DTOTemposLectivos)())
                    ii += 1
                    g = 0
                    LTemposAux.Clear()
                    LTemposAux.Add(_Tempo)
                    g += 1
                End If
            Next
            ' Stores the last chunk (with 25 periods, key 2 with one period). With no periods at
            ' all, key 0 gets an empty list, so each day still yields one page.
            If g <= 12 Then DictTemposLectivos.Add(ii, LTemposAux)

            For Each SR As DTOSumariosAnteriores In SumariosAnteriores
                Datas = Split(SR.Datas, "#")
                LDatas.Add(SR.Datas)
            Next



            'Ciclo para gerar tabelas 
            For Each i As Integer In DictTemposLectivos.Keys

                ' Pads short chunks to exactly twelve with blank periods (Tempo 0, empty times).
                ' The report always gets twelve columns, and GeraMapa065b prints blanks for them.
                If DictTemposLectivos(i).Count < 12 Then
                    For ix = DictTemposLectivos(i).Count To 11
                        DictTemposLectivos(i).Add(New DTOTemposLectivos(0, 0, 0, "", ""))
                    Next
                End If

                ' One call per page for the same day, passing that page's twelve periods; the
                ' returned rows carry Presenca1 to Presenca12 and NumProcesso.
                dtOriginal = ServicoImpressoes.ImprimirMapa065b(_IDTurma, DataInicio, DataInicio, LDatas, DictTemposLectivos(i), _OrdenarPautaAlfabeticamente)

                ' Page 0 gets only its own count. Later pages write the stored total plus this
                ' page's marks. Every page then adds its own marks into TotalPresencasAlunos.
                If i = 0 Then
                    UpdateTotalPresencasAlunos(dtOriginal)
                    PreenchePresencasAlunosAcumul(dtOriginal, TotalPresencasAlunos)
                Else
                    UpdateTotalPresencasAlunos(dtOriginal, TotalPresencasAlunos)
                    PreenchePresencasAlunosAcumul(dtOriginal, TotalPresencasAlunos)
                End If

                ' Each call adds one report page. Pages are added day by day, and within a day in
                ' chunk order, so the PDF follows that order.
                GeraMapa065b(dtOriginal, DictTemposLectivos(i), _NomeCurso, _AnoInicioFim, _NomeTurma, DataInicio)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Publishes every page added so far as a PDF named after the button text and keeps the result
    ''' in _pdf.
    ''' </summary>
    Private Sub MostraResultados()
        Me.Cursor = Cursors.WaitCursor
        Dim pr As New PrePrintDTO
        pr.Formato = DownloadContentType.PDF
        _pdf = PublishWithFileName(_send, pr, NomeReduzidoRelatorio)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub GeraMapa065b(DT As DataTable, ListaTempos As List(Of DTOTemposLectivos), NomeCurso As String, AnoInicioFim As String,
                             NomeTurma As String, Dia As Date)

        ' ================================================================================================
        ' PREENCHER AS PROPRIEDADES DO CONSTRUTOR DO TELERIK
        Dim cons As New Construtor

        cons.AnoInicioFim = AnoInicioFim
        cons.AnoLetivo = _AnoLectivoTexto
        cons.Mes = Dia.ToShortDateString
        cons.NomeCurso = NomeCurso
        cons.NomeMod = "Mod. P065b"
        cons.NomeTurma = NomeTurma

        ' ================================================================================================
        'PREENCHER AS PROPRIEDADES DO DICIONÁRIO - Horas
        Dim _dic As New Dictionary(Of String, Object)

        ' Keys run from 1 to 12 for padded lists. Aula gets the period number, while Dia and Mod
        ' get its start and end times.
        Dim num As Integer = 1
        For Each _Tempo As DTOTemposLectivos In ListaTempos
            ' Padding periods have Tempo 0 and show an empty cell instead of "0".
            _dic.Add("Aula" & num, If(_Tempo.Tempo = 0, "", CStr(_Tempo.Tempo)))
            _dic.Add("Dia" & num, _Tempo.HoraInicio)
            _dic.Add("Mod" & num, _Tempo.HoraTermo)
            num += 1
        Next

        su.SetValuesOfDictionaryTo(Of Construtor)(_dic, cons)

        ' ================================================================================================
        ' Inicializar o objeto REPORT do Telerik
        Dim rpt As New Relatorios.Profissional.P65B(cons)

        rpt.AddSource(DT)

        AddPage(rpt, DownloadContentType.PDF, False)

    End Sub

    ''' <summary>
    ''' Counts the "P" marks in the row's twelve presence columns and writes them, plus any total
    ''' already stored for that student, into NumMatricula. That column carries the running count
    ''' shown on the page.
    ''' </summary>
    Private Sub UpdateTotalPresencasAlunos(ByVal DTFinal As DataTable, Optional ByVal dictTotaisAcumul As Dictionary(Of Integer, Integer) = Nothing)
        For Each DR As DataRow In DTFinal.Rows
            ' Students are matched by NumProcesso. Rows where it is missing fall back to 0 and
            ' share one total.
            Dim NumAluno As Integer = DR.Try("NumProcesso", 0)

            ' Only an exact "P" counts as present. Any other value, or the "" fallback, counts as
            ' 0.
            Dim AulaP1 As Integer = If(DR.Try(Of String)("Presenca1", "") = "P", 1, 0)
            Dim AulaP2 As Integer = If(DR.Try(Of String)("Presenca2", "") = "P", 1, 0)
            Dim AulaP3 As Integer = If(DR.Try(Of String)("Presenca3", "") = "P", 1, 0)
            Dim AulaP4 As Integer = If(DR.Try(Of String)("Presenca4", "") = "P", 1, 0)

            Dim AulaP5 As Integer = If(DR.Try(Of String)("Presenca5", "") = "P", 1, 0)
            Dim AulaP6 As Integer = If(DR.Try(Of String)("Presenca6", "") = "P", 1, 0)
            Dim AulaP7 As Integer = If(DR.Try(Of String)("Presenca7", "") = "P", 1, 0)
            Dim AulaP8 As Integer = If(DR.Try(Of String)("Presenca8", "") = "P", 1, 0)
            Dim AulaP9 As Integer = If(DR.Try(Of String)("Presenca9", "") = "P", 1, 0)
            Dim AulaP10 As Integer = If(DR.Try(Of String)("Presenca10", "") = "P", 1, 0)
            Dim AulaP11 As Integer = If(DR.Try(Of String)("Presenca11", "") = "P", 1, 0)
            Dim AulaP12 As Integer = If(DR.Try(Of String)("Presenca12", "") = "P", 1, 0)

            Dim valSom As Integer = 0
            ' On page 0 no dictionary is passed, so only this page's marks are written.
            If dictTotaisAcumul IsNot Nothing Then
                If dictTotaisAcumul.ContainsKey(NumAluno) Then valSom = dictTotaisAcumul(NumAluno)
            End If

            ' Example: 3 marks on page 0 give 3 and store 3; 2 marks on page 1 then give 3 + 2 =
            ' 5.
            DR("NumMatricula") = valSom + (AulaP1 + AulaP2 + AulaP3 + AulaP4 + AulaP5 + AulaP6 + AulaP7 + AulaP8 + AulaP9 + AulaP10 + AulaP11 + AulaP12)

            ' Marks the edited row as unchanged so the DataTable does not treat the count as a
            ' pending edit.
            DR.AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' Adds this page's "P" count to each student's stored total. It must run after
    ''' UpdateTotalPresencasAlunos on the same table, or the page's marks would count twice in
    ''' NumMatricula.
    ''' </summary>
    Private Sub PreenchePresencasAlunosAcumul(ByVal DT As DataTable, dictTotaisAcumul As Dictionary(Of Integer, Integer))
        For Each DR As DataRow In DT.Rows
            Dim NumAluno As Integer = DR.Try("NumProcesso", 0)

            Dim AulaP1 As Integer = If(DR.Try(Of String)("Presenca1", "") = "P", 1, 0)
            Dim AulaP2 As Integer = If(DR.Try(Of String)("Presenca2", "") = "P", 1, 0)
            Dim AulaP3 As Integer = If(DR.Try(Of String)("Presenca3", "") = "P", 1, 0)
            Dim AulaP4 As Integer = If(DR.Try(Of String)("Presenca4", "") = "P", 1, 0)

            Dim AulaP5 As Integer = If(DR.Try(Of String)("Presenca5", "") = "P", 1, 0)
            Dim AulaP6 As Integer = If(DR.Try(Of String)("Presenca6", "") = "P", 1, 0)
            Dim AulaP7 As Integer = If(DR.Try(Of String)("Presenca7", "") = "P", 1, 0)
            Dim AulaP8 As Integer = If(DR.Try(Of String)("Presenca8", "") = "P", 1, 0)
            Dim AulaP9 As Integer = If(DR.Try(Of String)("Presenca9", "") = "P", 1, 0)
            Dim AulaP10 As Integer = If(DR.Try(Of String)("Presenca10", "") = "P", 1, 0)
            Dim AulaP11 As Integer = If(DR.Try(Of String)("Presenca11", "") = "P", 1, 0)
            Dim AulaP12 As Integer = If(DR.Try(Of String)("Presenca12", "") = "P", 1, 0)

            Dim Tot As Integer = AulaP1 + AulaP2 + AulaP3 + AulaP4 + AulaP5 + AulaP6 + AulaP7 + AulaP8 + AulaP9 + AulaP10 + AulaP11 + AulaP12

            ' The first page of a day creates the entry. Later pages add to it. Two rows with the
            ' same NumProcesso on one page both add to the same entry.
            If dictTotaisAcumul.ContainsKey(NumAluno) Then
                dictTotaisAcumul(NumAluno) += Tot
            Else
                dictTotaisAcumul(NumAluno) = Tot
            End If
        Next
    End Sub
End Class
