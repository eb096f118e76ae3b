' Two report buttons, one for absence records per student and one for behaviour records per
' teacher. Each adds one page for every selected student or teacher that has data, then publishes
' the pages together. EB035 validates through Utils.BadDataOn; PrePrint then calls PrintASync,
' which runs BuildPageData in an ASyncTask and publishes from the task's completion lambda. EB038
' runs in the calling thread: ImprimeMapa038 shows a wait cursor, loops over the teachers, adds
' pages and publishes at the end. In both, an entry whose data table has no rows produces no page.
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.EnsinoBasico.Impressao

''' <summary>
''' Absence records per student: the selection needs a class and one or more students.
''' </summary>
Public Class EB035
    Inherits ButtonTelerik
    Implements IAmReportButton


    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB035")
        ButtonToolTip = "Registo de Faltas P/ Aluno"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Overloads ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A fresh dictionary on each read, with Turma, Aluno and Alunos turned on.
            Dim _needed As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each f As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                _needed(f) = False
            Next

            _needed(ReportDataNeeded.Turma) = True
            _needed(ReportDataNeeded.Aluno) = True
            _needed(ReportDataNeeded.Alunos) = True

            Return _needed
        End Get
    End Property

    Public Overloads ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Private Sub Print()
        ' The keys are warning descriptions and each value is True where a selection is missing.
        ' The student check passes when FK_Matricula is set or Matriculas has entries.
        Dim badData = New Dictionary(Of String, Boolean)
        Dim UserSession = SessionHelper.GetFromSession()

        badData(MyMsg.MyWarnings.NaoSelecionouATurma.GetDescription) = UserSession.Report.FK_Turma = 0
        badData(MyMsg.MyWarnings.NaoSelecionouOAluno.GetDescription) = UserSession.Report.FK_Matricula = 0 AndAlso UserSession.Report.Matriculas.Count = 0

        If Utils.BadDataOn(badData) Then
            Exit Sub
        End If

        ' Only the clock-interval and PDF/Excel options are offered; no date range is asked for.
        PrePrint.Open(AddressOf PrintASync, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.PDF_Excel)
    End Sub

    Private Sub PrintASync(opcoes As PrePrintDTO)
        Dim pageData As New DTOReport

        ' The options and pageData reach BuildPageData as an object array whose order, options
        ' first, must match the casts there. The lambda publishes with the same options and stores
        ' the bytes in _pdf.
        Call New ASyncTask(300, "", Nothing).Run(AddressOf BuildPageData, New Object() {opcoes, pageData},
           Sub() _pdf = Publish(_send, opcoes))
    End Sub

    Private Sub BuildPageData(param As Object())

        ' Implicit conversion from Object, so a wrong element type fails only at run time.
        Dim opcoes As PrePrintDTO = param(0)

        Dim pageData As DTOReport = param(1)
        Dim srvTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim srvEB035 As New InovarServices.EnsinoBasico.Impressao.EB035
        Dim srvEscola As New InovarServices.GLOBAL_.EscolaService

        Dim turmaId As Integer = pageData.MySession.Report.FK_Turma
        Dim possuiHorario As Boolean = opcoes.HoraInicioHoraTermo

        ' Computed once for the class and passed to each student's report constructor.
        Dim usesModuleComunicadoV3 As Boolean = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(turmaId)

        ' Students come from the Matriculas keys. FK_Matricula is used only when that list is
        ' empty, so a non-empty list ignores it.
        Dim alunoIds As New List(Of Integer)(pageData.MySession.Report.Matriculas.Keys)
        If alunoIds.Count = 0 AndAlso pageData.MySession.Report.FK_Matricula <> 0 Then
            alunoIds.Add(pageData.MySession.Report.FK_Matricula)
        End If

        For Each alunoId In alunoIds
            Dim dtDadosRpt As New DataTable()
            ' Classes on semesters use ListarSemestres without dates; other classes use Listar
            ' with the class's period dates from DaListaDatasPeriodos.
            Dim UsesSemestres As Boolean = InovarServices.Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(turmaId)
            If UsesSemestres Then
                dtDadosRpt = srvEB035.ListarSemestres(alunoId, turmaId, possuiHorario)
            Else
                dtDadosRpt = srvEB035.Listar(alunoId, turmaId, pageData.DaListaDatasPeriodos(turmaId), possuiHorario)
            End If

            ' A student with no rows gets no page.
            If dtDadosRpt.Rows.Count = 0 Then
                Continue For
            End If

            Dim total As String = ""
            ' Each count is the number of rows with that IDFalta code in the same table.
            Dim conta4 As Integer = dtDadosRpt.Select("IDFalta = 4").Length
            Dim conta1 As Integer = dtDadosRpt.Select("IDFalta = 1").Length
            Dim conta2 As Integer = dtDadosRpt.Select("IDFalta = 2").Length
            Dim conta3 As Integer = dtDadosRpt.Select("IDFalta = 3").Length
            Dim conta5 As Integer = dtDadosRpt.Select("IDFalta = 5").Length
            Dim conta6 As Integer = dtDadosRpt.Select("IDFalta = 6").Length

            ' The summary lists the non-zero counts in the order 4, 1, 2, 3, 5, 6, with "; " only
            ' between entries. For example, two rows with IDFalta 4 and three with IDFalta 1 give
            ' "2(J); 3(I)". A table with none of these codes leaves the summary empty.
            If conta4 <> 0 Then total = String.Concat(conta4, "(J)")
            If conta1 <> 0 Then total = String.Concat(total, If(Trim(total) = "", "", "; "), conta1, "(I)")
            If conta2 <> 0 Then total = String.Concat(total, If(Trim(total) = "", "", "; "), conta2, "(M)")
            If conta3 <> 0 Then total = String.Concat(total, If(Trim(total) = "", "", "; "), conta3, "(D)")
            If conta5 <> 0 Then total = String.Concat(total, If(Trim(total) = "", "", "; "), conta5, "(P)")
            If conta6 <> 0 Then total = String.Concat(total, If(Trim(total) = "", "", "; "), conta6, "(TPC)")

            Dim repor As New Relatorios.Alunos.EB035(New Relatorios.Alunos.EB035.Construtor With {.AnoLetivo = pageData.MySession.AnoLectivo.Texto,
                    .Escola = srvEscola.DaNomeEscolaPelaTurma(turmaId), .IDRelatorio = NomeReduzidoRelatorio, .NomeTurma = srvTurma.DaNomeTurmaComAno(turmaId, True),
                    .TotalFaltasPorTipo = total},
                                                                 usesModuleComunicadoV3)

            ' The same table supplies the report rows; it is disposed only after AddPage.
            repor.AddSource(dtDadosRpt)

            ' Each student's page is added in the chosen format; all pages are published once, by
            ' the completion lambda in PrintASync.
            AddPage(repor, opcoes.Formato, False)

            dtDadosRpt.Dispose()
        Next

    End Sub
End Class

''' <summary>
''' Behaviour records per teacher: the selection needs one or more teachers.
''' </summary>
Public Class EB038
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB038")
        ButtonToolTip = "Registo de Comportamento Por Docente"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Overloads ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _needed As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each f In [Enum].GetValues(GetType(ReportDataNeeded))
                _needed(f) = False
            Next

            _needed(ReportDataNeeded.Professor) = True

            Return _needed
        End Get
    End Property

    Public Overloads ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Private Sub Print()
        Dim UserSession As SessionHelper = SessionHelper.GetFromSession()
        ' Passes when either a single teacher or any entry in Professores is selected.
        If UserSession.Report.FK_Professor = 0 AndAlso UserSession.Report.Professores.Count = 0 Then
            MyMsg.W("Não seleccionou o docente.")
            Exit Sub
        End If

        ' Only the date range is asked for, and the options go straight to ImprimeMapa038 without
        ' an ASyncTask.
        PrePrint.Open(AddressOf ImprimeMapa038, PrePrint.Opcao.DataInicio_DataTermo)

    End Sub

    Private Sub ImprimeMapa038(ByVal dtoPre As PrePrintDTO)
        ' The wait cursor stays until the last line, after Publish returns.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        Dim UserSession As SessionHelper = SessionHelper.GetFromSession()
        ' A copy of Professores, so adding the FK_Professor fallback leaves the session's
        ' collection unchanged. The fallback uses an empty name because only the keys are read.
        Dim DictProfessores As New Dictionary(Of Integer, String)(UserSession.Report.Professores)

        If DictProfessores.Count = 0 AndAlso UserSession.Report.FK_Professor <> 0 Then
            DictProfessores.Add(UserSession.Report.FK_Professor, "")
        End If

        Dim data As New DTOReport

        For Each item In DictProfessores
            ' One table per teacher, for the school year (AnoLectivo.Inteiro) and the chosen date
            ' range.
            Dim _TabelaImpressao As DataTable = New InovarServices.EnsinoBasico.ImpressoesService().ImprimirMapa038(item.Key, UserSession.AnoLectivo.Inteiro,
                                                                                                                    dtoPre.DataInicio, dtoPre.DataTermo)

            If _TabelaImpressao.Rows.Count = 0 Then
                Continue For
            End If

            ' The report object is disposed when the Using block ends, right after AddPage.
            Using rpt As New Relatorios.Alunos.EB038.Relatorio(NomeReduzidoRelatorio)
                ' The table rows are turned into a typed Formula list, which becomes the report
                ' data.
                Dim Formula = DataTables.ToTypedList(Of Relatorios.Alunos.EB038.Formula)(_TabelaImpressao)

                rpt.SetToReport(Formula)

                AddPage(rpt, dtoPre.Formato, False)
            End Using

            _TabelaImpressao.Dispose()
        Next


        ' Publish runs once after the loop, so all teachers' pages go out together; if no teacher
        ' has rows, no page is added before this call.
        Me._pdf = Publish(_send, dtoPre, NomeReduzidoRelatorio)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub


End Class
