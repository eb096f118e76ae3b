' Builds a licensing-request report for an unlicensed application and either hands it to the user
' or emails it. A click on btPLic opens a two-option dialog: the first option calls GeraRelatorio
' and the second calls EnviaRelatorio. GeraRelatorio fills the report's formula fields from the
' current school and the first user in the Supervisor role, and exports the report to PDF in _pdf.
' The _send flag, which Print can set, decides whether that PDF is downloaded directly or
' published as a print message on the bus. EnviaRelatorio reuses the generated _pdf as an email
' attachment.
Imports System.ComponentModel
Imports System.Web.Security
Imports GUILayer
Imports InovarAlunos.Relatorios.Crystal
Imports InovarDal
Imports InovarServices.EMAIL
Imports InovarSisoDal.CentralCandidaturas
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.[Shared]

Partial Public Class PLic
    Inherits InovarMais.Core.Web.UserControlBase
    Implements IAmReportButton

    ''' <summary>
    ''' Starts as True, so a plain button click downloads the file. Print(send) and EnviaRelatorio
    ''' overwrite it, and the new value stays for later clicks.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled only by GeraRelatorio and exposed through PDF; it is Nothing until a report has been
    ''' generated.
    ''' </summary>
    Private _pdf As Byte()

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "IAmReportButton"

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The long report name is whatever tooltip is attached to the button.
            Return ToolTip1.GetToolTip(btPLic)
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return btPLic.Text
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag and then simulates a click, so callers go through the same choice dialog as
    ''' a user.
    ''' </summary>
    Public Shadows Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPLic.PerformClick()
    End Sub

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array: this report is not tied to any teaching level.
            Return {}
        End Get
    End Property

    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is mapped to False, so the report asks for no extra
            ' data.
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each nd In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(nd) = False
            Next
            Return ret
        End Get
    End Property

#End Region

    Private Sub btPLic_Click(sender As Object, e As EventArgs) Handles btPLic.Click

        ' OpcaoUm ("Imprimir") generates the report, and OpcaoDois ("Enviar") generates and emails
        ' it.
        Dim qNC As New JEscolheUmaDeDuasOpcoes With {.OpcaoUmAction = AddressOf GeraRelatorio, .OpcaoDoisAction = AddressOf EnviaRelatorio}
        qNC.PopulateForm("Aplicação não licenciada", "Deseja imprimir o pedido de licenciamento ou enviar por e-mail?", "Imprimir", "Enviar")
        qNC.ShowDialog()

    End Sub

    Private Sub GeraRelatorio()

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' The version string is the major number, a dot and the minor number as formatted by
        ' DaMinorVersion.
        Dim mVersion As String = My.Application.Info.Version.Major & "." & UtilsNewLayout.DaMinorVersion(CStr(My.Application.Info.Version.Minor))
        Dim sEmail As String = ""
        Dim ProgramName As String = "LandaRia Web"
        Dim UserName As String = ""

        'Vamos buscar o primeiro supervisor que existir.
        For Each sUserName As String In Roles.GetUsersInRole("Supervisor")
            ' Only the first user returned for the role is used. If the role is empty, UserName
            ' stays "".
            UserName = sUserName
            Exit For
        Next

        'vamos ver o email desse supervisor
        Dim myUser As MembershipUser = Membership.GetUser(UserName)
        ' If no user is found, sEmail stays "" and the Email field is printed empty.
        If myUser IsNot Nothing Then sEmail = myUser.Email

        Dim e As New DALIDENT.Escola(ApplicationHelper.GetFromApplication.Escola.ID)

        Using r As New P067_Pedido_Licenciamento

            ' Spaces in the school's print name are replaced by "#" before the name goes into the
            ' formula.
            r.DataDefinition.FormulaFields.Item("NomeEscola").Text = Replace(e.NomeImpressao, " ", "#").ToCrystal
            r.DataDefinition.FormulaFields.Item("NomePrograma").Text = ProgramName.ToCrystal
            r.DataDefinition.FormulaFields.Item("CodigoCliente").Text = e.CodCliente.ToCrystal
            r.DataDefinition.FormulaFields.Item("NIF_Cliente").Text = e.Nif.ToCrystal
            r.DataDefinition.FormulaFields.Item("Email").Text = sEmail.ToCrystal
            r.DataDefinition.FormulaFields.Item("VersaoPrograma").Text = mVersion.ToCrystal
            ' Assigned as an already quoted literal, without going through ToCrystal.
            r.DataDefinition.FormulaFields.Item("NomeMod").Text = "'EB067'"
            ' The PDF bytes must be captured before the Using block disposes the report.
            _pdf = r.ExportToStream(CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat).ToByteArray

            r.Close()
        End Using


        ' True sends the file to the browser as a download. False publishes an ImprimeRelatorio
        ' message carrying the same bytes under this session.
        If _send Then
            SendFile(_pdf, "PedidoLicenciamento.pdf", DownloadContentType.PDF)
        Else
            Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, _pdf, "PedidoLicenciamento", ".pdf", DownloadContentType.PDF))
        End If

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

    Private Sub EnviaRelatorio()

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' Forcing False makes GeraRelatorio take the publish branch, and _pdf is left filled for
        ' the attachment below. The flag remains False afterwards.
        _send = False
        GeraRelatorio()

        Dim Email = New EmailService
        Dim AttachList = New List(Of InovarServices.DALDTOs.DTOAnexoEmail)
        Dim data = New DTOReport

        AttachList.Add(New InovarServices.DALDTOs.DTOAnexoEmail(0, 0, "PedidoLicenciamento.pdf", _pdf))

        ' The message is sent from the school's address with the configured SMTP settings and the
        ' freshly generated PDF as its only attachment.
        Dim sResult = Email.SendEmailComAnexos_V2(data.MyApp.Escola.Nome, data.MyApp.Config.EmailSMTP, data.MyApp.Config.EmailLoginSMTP, data.MyApp.Config.EmailPasswSMTP, data.MyApp.Config.EmailPortaSMTP, data.MyApp.Config.EmailEnableSSL, "Pedido de licenciamento", data.MyApp.Escola.Email, "geral@fornecedor.example", "Em anexo", AttachList, data.MyApp.Config.EmailNomeAmigavel, data.MyApp.Config.EmailResponderPara, Nothing)

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

        ' An empty result is treated as success. Any other returned text is shown to the user
        ' unchanged.
        If sResult = "" Then sResult = "Email enviado com sucesso."

        MyMsg.W(sResult)

    End Sub

End Class
