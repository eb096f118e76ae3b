' Prints a per-discipline enrolment cancellation request for one chosen student. Print requires a
' student, an enrolment and a class in the session, and it stores the audit context. ImprimeMapa08
' opens a dialog for choosing disciplines and wires its ActualizaDisciplinas event to
' PreencheReport. That handler builds the report bytes, publishes them as PDF, and writes an
' access log for the student's birth date. The private fields set in Print are read only later, by
' the handler and SaveRGPDLog, so Print must run first.
Imports System.Collections.Generic
Imports System.Linq
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices
Imports MembershipRolesProfiles.RGPD

Public Class S08
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Controls whether the publish step sends the output. It is set by Print(send) and read in
    ''' PreencheReport.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds the bytes of the last published PDF. It is Nothing until PreencheReport has run.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property [PDF] As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        MyBase.New
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S08")
        Me.ButtonToolTip = "Requerimento de Anulação de Matricula por Disciplina"
        ' The click calls the private Print directly, so _send keeps its current value, which is
        ' True unless an earlier Print(send) changed it.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "InterfaceImplementation"
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoSecundario}
        End Get
    End Property

    ''' <summary>
    ''' Only Turma and Aluno are switched on, and every other ReportDataNeeded value stays False.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(v) = False
            Next

            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Aluno) = True

            Return ret
        End Get
    End Property
#End Region

    Private Sub Print()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession
        ' All three ids are needed, and any one of them being zero shows the student warning and
        ' stops.
        If mySession.Report.FK_Aluno = 0 OrElse _
           mySession.Report.FK_Matricula = 0 OrElse _
           mySession.Report.FK_Turma = 0 Then

            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        ' User entity, caller IP, view name (short name, a space, then long name) and user name
        ' are captured here because the dialog callback uses them afterwards.
        Me._entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        Me._ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        Me._vista = String.Concat(NomeReduzidoRelatorio, " ", NomeExtensoRelatorio)

        Me._user = mySession.User.Nome

        ImprimeMapa08(mySession.Report.FK_Matricula,
                      mySession.Report.FK_Aluno,
                      EB020Session.Requerimento,
                      mySession.Report.FK_Turma)
    End Sub

    ''' <summary>
    ''' Sets the wait cursor, loads the enrolment's disciplines into the selection dialog, and
    ''' subscribes PreencheReport before showing it. The cursor returns to default at the end of
    ''' PreencheReport.
    ''' </summary>
    Private Sub ImprimeMapa08(ByVal IDMatricula As Int32, IDAluno As Int32, ByVal Requerimento As String, IDTurma As Int32)
        Me.Cursor = Cursors.WaitCursor

        Dim dtDisciplinas As DataTable = New Global.InovarServices.EnsinoSecundario.Impressao.S08().GetDisciplinas(IDMatricula)
        Dim disciplinaForm As New JEscolheDisciplinasParaAnulacao

        disciplinaForm.PopulateForm(dtDisciplinas)
        AddHandler disciplinaForm.ActualizaDisciplinas, New Action(Of DataTable, Boolean)(AddressOf PreencheReport)
        disciplinaForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs when the dialog raises ActualizaDisciplinas, receiving the chosen disciplines and
    ''' whether to include the reason.
    ''' </summary>
    Private Sub PreencheReport(dt As DataTable, incluirMotivo As Boolean)
        ' DTOReport supplies the session and application values used below for ids, school year
        ' and school name.
        Dim data As New DTOReport()
        Dim raImpressao As New Global.InovarServices.EnsinoSecundario.Impressao.S08()

        ' One timestamp feeds both the written-out date text and the print date, so the two agree.
        Dim data_print As DateTime = Now
        Dim _report As Byte() = raImpressao.GetReport(dt,
                                                      incluirMotivo,
                                                      data.MySession.Report.FK_Matricula,
                                                      NomeReduzidoRelatorio,
                                                      data.MySession.Report.FK_Aluno,
                                                      data.MySession.AnoLectivo.Inteiro,
                                                      data.MyApp.Escola.NomeImpressao,
                                                      data.MyApp.Escola.TipoOrgaoGestao,
                                                      UtilsNewLayout.GetLocalidadeEscola(),
                                                      Utils.ConstroiDataExtenso(data_print, False),
                                                      _user,
                                                      data_print,
                                                      "",
                                                      False,
                                                      False)

        ' The report bytes are added as a page and then published as PDF with a ".pdf" extension,
        ' and the result is stored in _pdf.
        AddPage(_report)
        Me._pdf = PublishWithFileName(_send,
                                                DownloadContentType.PDF,
                                                ".pdf",
                                                NomeReduzidoRelatorio,
                                                False)

        ' The student is loaded by id only to build the audit entity for the log.
        Dim aluno As InovarDal.DALIDENT.IdentAluno = New InovarDal.DALIDENT.IdentAluno(data.MySession.Report.FK_Aluno)
        SaveRGPDLog(aluno)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SaveRGPDLog(aluno As Global.InovarDal.DALIDENT.IdentAluno)
        ' The log is written only for a loaded, existing student. It lists "Data de nascimento" as
        ' the viewed field, together with the IP, view name and user entity captured in Print.
        If (Not aluno Is Nothing AndAlso
            Not aluno.IsNew) Then

            Dim v = {"Data de nascimento"}

            Dim lista = v.ToList()
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, Global.InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), lista, _entUtilizador))
        End If
    End Sub

    ''' <summary>
    ''' This audit context is filled in Print and stays empty until Print runs.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private _user As String
End Class
