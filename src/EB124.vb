' Lists support lessons per teacher and publishes them as one PDF. Administrators get the
' JImprimeApoioPorDocente dialog. Other users get the report for the teacher held in the session's
' report data. On Load the button registers on the bus for ImprimeRelatorioApoiosPorDocente
' messages, and React runs GeraReport for the teacher ids a message carries. GeraReport adds one
' page per teacher and then publishes them all into _pdf.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico

Public Class EB124
    Inherits ButtonTelerik
    Implements IAmReportButton,
               Bus.IHandle(Of Msg.ImprimeRelatorioApoiosPorDocente)

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB124")
        Me.ButtonToolTip = "Lista de apoios por docente"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Interface"
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Every value is left False, so this report declares no data as needed.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) _
        Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each n In [Enum].GetValues(GetType(ReportDataNeeded))
                result(CType(n, ReportDataNeeded)) = False
            Next
            Return result
        End Get
    End Property


#End Region

    Private Overloads Sub Print()
        Me.Cursor = Cursors.WaitCursor
        Dim s = SessionHelper.GetFromSession
        ' The administrator branch only shows the dialog; no report is built directly on this
        ' path.
        If s.User.E_Administrador Then
            Dim frm As New JImprimeApoioPorDocente
            frm.PopulateForm()
            frm.ShowDialog()
        Else
            ' Zero means no teacher is set; the cursor is restored before warning and leaving.
            If s.Report.FK_Professor = 0 Then
                Me.Cursor = Cursors.Default
                MyMsg.W("Selecione um professor")
                Exit Sub
            End If
            Dim l As New List(Of Integer)
            l.Add(s.Report.FK_Professor)
            GeraReport(l)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Sub GeraReport(lIdProfessor As List(Of Integer))
        Dim lReports As New List(Of IO.Stream)
        Dim serviceMatricula As New InovarServices.EnsinoBasico.MatriculaService
        Dim serviceTurma As New InovarServices.EnsinoBasico.TurmaService

        ' For each teacher: load the name, query the year's map, stamp the name on every row and
        ' add a page; Using disposes the table and report after AddPage.
        For Each idProfessor In lIdProfessor

            Dim prof As New InovarDal.DALIDENT.Professor(idProfessor)
            Using Ip = New InovarServices.EnsinoBasico.ImpressoesService().ImprimeMapa124(idProfessor, SessionHelper.GetFromSession.AnoLectivo.Inteiro)
                Using rpt As New Relatorios.Alunos.EB124.Relatorio
                    Dim l = Ip.ToTypedList(Of Relatorios.Alunos.EB124.Formula)()
                    For Each d In l
                        d.Docente = prof.Nome
                    Next
                    rpt.SetToReport(l)
                    AddPage(rpt, DownloadContentType.PDF, False)
                End Using
            End Using
        Next
        ' One publish after the loop, so every teacher in the list ends up in the same PDF.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)
    End Sub

#Region "Extra Print Needs"

    ''' <summary>
    ''' The session id is the identity reported to the bus and also the id React checks against.
    ''' </summary>
    ReadOnly Property Identity() As String Implements Bus.IIdentityible.Identity
        Get
            Return SessionId
        End Get
    End Property

    Public Sub React(message As Msg.ImprimeRelatorioApoiosPorDocente) Implements Bus.IHandle(Of Msg.ImprimeRelatorioApoiosPorDocente).React
        ' Skips a message when AlreadyCalledBy reports this session id; otherwise builds the
        ' report for its teacher list.
        If Not message.AlreadyCalledBy(SessionId) Then
            GeraReport(message.LIDDocentes)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Registration happens on Load, so React receives nothing before the control loads.
    ''' </summary>
    Private Sub EB124_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Bus.Register(Of Msg.ImprimeRelatorioApoiosPorDocente)(Me)
    End Sub


End Class
