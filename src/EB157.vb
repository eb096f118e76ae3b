' Lists the students of one or more classes who missed the first lesson of the current day, with
' one page per class, and publishes the pages as a PDF. Print decides where the classes come from:
' a class list in the session is printed directly, and otherwise the pre-print dialog asks whether
' to print every class. Imprime runs without an ASyncTask. It calls ImprimeFaltasTurma for each
' class with today's date and then publishes the collected pages into _pdf.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos.EB157

Public Class EB157 : Inherits ButtonTelerik : Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()
    Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB157")
        Me.ButtonToolTip = "Lista de faltas ao primeiro tempo"
        Me.SetActionToPrintClick(New System.Action(AddressOf Print))
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each needed In System.Enum.GetValues(GetType(ReportDataNeeded))
                _dic(CType(needed, ReportDataNeeded)) = False
            Next
            _dic(ReportDataNeeded.Turma) = True
            ' Only Turma and Turmas are True; no student data is requested because each page
            ' covers a whole class.
            _dic(ReportDataNeeded.Turmas) = True
            Return _dic
        End Get
    End Property

    Private Sub Print()

        Dim _session As SessionHelper = SessionHelper.GetFromSession

        ' Either a single class or a non-empty class list is enough to continue.
        If _session.Report.FK_Turma = 0 AndAlso _session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        If _session.Report.Turmas.Count > 0 Then
            Imprime(New PrePrintDTO With {.TodosTurmas = False})
            Exit Sub
        End If
        ' Reached only with a single class and no list; the dialog then decides between that class
        ' and all classes.
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.TodasTurmas)
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor

        Dim _session As SessionHelper = SessionHelper.GetFromSession
        Dim turmasImprimir = _session.Report.Turmas
        If data.TodosTurmas Then
            ' "All classes" prints every class returned for the current school year, leaving
            ' the session's class selection as it was.
            Dim turmasNivel As List(Of DALDTOs.DTOTurmas) = (New TurmaService).DaListaTurmas(1, _session.AnoLectivo.Inteiro)
            ' Keyed by PK_Turma, so a class returned twice is printed once, under the last name
            ' seen.
            Dim turmas As New Dictionary(Of Integer, String)
            For Each t In turmasNivel
                turmas(t.PK_Turma) = t.NomeTurma
            Next
            turmasImprimir = turmas
        End If

        ' If "all classes" returns nothing, the empty dictionary falls through to the single
        ' FK_Turma just as when no list was selected.
        If turmasImprimir.Count > 0 Then  'selecionou turmas nos filtros
            For Each _turma In turmasImprimir
                ImprimeFaltasTurma(_turma.Key, Now.Date)
            Next
        Else
            ImprimeFaltasTurma(_session.Report.FK_Turma, Now.Date)
        End If
        Me.Cursor = Cursors.Default
        ' Publishing happens even when no class produced a page; the cursor is reset on both sides
        ' of this call.
        _pdf = PublishWithFileName(_send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", Me.NomeReduzidoRelatorio, False)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ImprimeFaltasTurma(pkTurma As Integer, dia As Date)
        ' _dados is used only to reach the session for the school-year text.
        Dim _dados = New DTOReport
        Dim faltasTurma As FaltasTurmaTempo = (New FaltasService).DaListaDeAlunosTurmaComFaltaAPrimeiraAula(pkTurma, dia)
        Dim dt As DataTable = faltasTurma.AlunosToDataTable

        ' A class with no first-lesson absences adds no page.
        If dt.Rows.Count = 0 Then Exit Sub

        Dim objEscola As New GLOBAL_.EscolaService
        Dim _turmaService = New TurmaService
        ' Hora joins the slot's start and end, so "08:15" and "09:05" become "08:15 - 09:05".
        Dim Construtor = New Construtor With {
          .AnoLetivo = _dados.MySession.AnoLectivo.Texto,
          .Dia = faltasTurma.Dia.ToShortDateString,
          .Hora = faltasTurma.HoraInicio & " - " & faltasTurma.HoraTermo,
          .IDRelatorio = Me.NomeReduzidoRelatorio,
          .Turma = _turmaService.DaNomeTurmaComAno(pkTurma, True)
          }
        Using rpt As New Relatorios.Alunos.EB157(Construtor)
            rpt.AddSource(dt)
            AddPage(rpt, InovarMais.Core.Shared.DownloadContentType.PDF, False)
        End Using
        ' The table is disposed once the report that used it has been disposed.
        dt.Dispose()
    End Sub
End Class
