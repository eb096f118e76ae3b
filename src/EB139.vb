' Prints the personal identification data of the students in each selected class and records which
' students' sensitive data was shown. A click opens the pre-print dialog, which passes the chosen
' options back to Print(data). That handler checks that a class is selected and captures the user
' entity, caller IP and view name. It then builds one page per class through GenerateEachReport,
' publishes all pages in the chosen format and writes one access log. The student ids gathered
' while pages are built link page generation to the log, and they are reset at the start of every
' run.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports System.Linq
Imports InovarServices.Extensions
Imports InovarDal.IdentOrmModel
Imports InovarServices.DALDTOs
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.ConfigIDI

''' <summary>
''' EB139
''' </summary>
Public Class EB139
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
#Region " EB139 - Dados pessoais "

#Region " Properties "

    ''' <summary>
    ''' Send flag handed to Publish. It is True until Print(send) changes it, and that value is then
    ''' kept for later clicks.
    ''' </summary>
    Private _send As Boolean = True

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Holds the session's report selection and, once a run starts, the pre-print options whose
    ''' Formato each page uses.
    ''' </summary>
    Dim myrpo As New DTOReport
    Dim servicoTurma As New TurmaServiceNovoLayout
    Dim servicoImpressoes As New ImpressoesServiceNovoLayout
    Dim sTurma As New TurmaService
    ''' <summary>
    ''' The user entity, caller IP and view label are captured at the start of each run for the
    ''' access log.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Ids of every student printed in the current run; repeats are possible, and a row without
    ''' IdAluno adds 0.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)
#End Region

    Public Sub New()
        MyBase.New()

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB139")
        Me.ButtonToolTip = "Imprimir dados pessoais dos alunos"

        Me.SetActionToPrintClick(AddressOf Print)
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
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each need As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(need) = False
            Next

            ' Only the class and class-list selections are required, matching what Print(data)
            ' reads from the session.
            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Turmas) = True
            Return result
        End Get
    End Property

    Private Sub Print()
        ' The dialog offers ordering by name or by process number and a choice of PDF, DOC or
        ' Excel output, then calls Print(data) with the choices.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.OrdenaNomeProcesso, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        If myrpo.MySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _idsAlunos = New List(Of Integer)

        myrpo.PrePrintConfis = data
        For Each turma In myrpo.MySession.Report.Turmas
            GenerateEachReport(turma.Key, turma.Value, data.OrdenaNomeProcesso)
        Next
        ' Pages from all classes are published together; a class with no students adds no page,
        ' but the other classes still print.
        _pdf = Publish(_send, data)

        ' Logging runs after publishing and covers only the ids gathered in this run.
        SaveRGPDLog(_idsAlunos)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub GenerateEachReport(pkturma As Integer, NomeTurma As String, ordenacao As PreImpressao_OrdenaNomeProcesso.TipoOrdenacao)
        Dim dt = New DataTable()

        Me.Cursor = Cursors.WaitCursor
        dt = servicoImpressoes.ImprimirMapa139(pkturma)

        ' An empty class shows a warning and returns before adding a page, restoring the cursor
        ' set just above.
        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Impressões", "Não existem alunos para imprimir.")
            Exit Sub
        End If

        Dim report As New Relatorios.Alunos.EB139.Relatorio

        Dim formula As New Relatorios.Alunos.EB139.Formula

        Dim AnoTurma As String = New TurmaService().DaNomeAnoTurma(pkturma)
        Dim nomePlano = New CurriculosService().DaCursoDaTurma(pkturma)

        formula.AnoLetivo = myrpo.MySession.AnoLectivo.Texto
        formula.AnoTurma = AnoTurma & " - " & NomeTurma
        formula.IDRelatorio = ButtonText


        ' Any other ordering value leaves the rows in the order the service returned them.
        If ordenacao = PreImpressao_OrdenaNomeProcesso.TipoOrdenacao.Nome Then
            dt.OrderBy("Nome", True)
        ElseIf ordenacao = PreImpressao_OrdenaNomeProcesso.TipoOrdenacao.Processo Then
            dt.OrderBy("NumProcesso", True)
        End If

        For Each Row As DataRow In dt.Rows
            Dim dados As New Relatorios.Alunos.EB139.Formula.Dados
            ' A missing or null column falls back to an empty string, so the student still gets a
            ' row with blank fields.
            dados.NProcesso = DataRows.Try(Of String)(Row, "NumProcesso", "")
            dados.Nome = DataRows.Try(Of String)(Row, "Nome", "")
            dados.NumBI = DataRows.Try(Of String)(Row, "NumBI", "")
            dados.NumNIF = DataRows.Try(Of String)(Row, "NumNIF", "")
            dados.NumNib = DataRows.Try(Of String)(Row, "NumNIB", "")
            dados.NumUtente = DataRows.Try(Of String)(Row, "NumUtente", "")
            dados.NumSS = DataRows.Try(Of String)(Row, "NumSS", "")
            dados.DataNascimento = DataRows.Try(Of String)(Row, "DataNascimento", "")
            formula.ListaDados.Add(dados)
            _idsAlunos.Add(DataRows.Try(Of Integer)(Row, "IdAluno", 0))
        Next

        report.SetToReport(formula)
        AddPage(report, myrpo.PrePrintConfis.Formato, False)
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If idsAlunos.HasItems() Then
            ' The labels name the sensitive fields printed on the page. The ids are de-duplicated,
            ' so a student listed in two classes is logged once.
            Dim listaDadosSensiveis As List(Of String) = {"Data de nascimento", "Doc. Ident", "NIF", "Cartão Utente", "NISS", "NIB"}.ToList()
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct().ToList()), listaDadosSensiveis, _entUtilizador))
        End If
    End Sub


#End Region

End Class
