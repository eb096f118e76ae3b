' Builds a list of students who are of age or close to it, publishes it in the format the user
' picks, and then logs which students' personal data it exposed. A click opens the PrePrint
' chooser. Its callback, Print(data), records the format, extension, application, school year,
' user entity, caller IP and view name in fields. It then starts an ASyncTask that runs
' GenerateReport and afterwards DoFinalWork. GenerateReport fills _idsAlunos from the report's own
' rows. DoFinalWork publishes the result and passes those ids to SaveRGPDLog.
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices
Imports MembershipRolesProfiles

Public Class EB195
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

#Region " Private "

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property
    ''' <summary>
    ''' The user entity, IP and view name are captured in Print(data), before the async work starts,
    ''' and are reused by SaveRGPDLog after publishing.
    ''' </summary>
    Private _entUtilizador As RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' A new empty list is created on each Print(data), so ids from an earlier run are never logged
    ''' again.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)
    Private _tipo As DownloadContentType
    Private _extensao As String
    Private appl As ApplicationHelper
    Private anoLetivo As SessionHelperAnoLectivo

#End Region

#Region " Constructors "

    Public Sub New()

        'Printing button properties
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB195")
        ButtonToolTip = "Lista de alunos maiores de idade ou prestes a atingir a maioridade"
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

#End Region

#Region " Propriedades "

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, Me.ButtonText)
        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needs As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each x As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(x) = False
            Next
            Return needs
        End Get
    End Property

#End Region

    Private Sub Print()
        ' The PrePrintDTO overload is passed as the callback, so nothing is generated until the
        ' user confirms a format in PrePrint.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub

    Private Sub Print(ByVal data As PrePrintDTO)
        Me._tipo = data.Formato
        Me._extensao = data.Extensao
        appl = ApplicationHelper.GetFromApplication
        anoLetivo = SessionHelper.GetFromSession.AnoLectivo
        Me._entUtilizador = RGPD_Helper.GetEntidadeUtilizador
        Me._ip = Web.Extensions.UI.General.GetCallerIP(Me)
        Me._vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        Me._idsAlunos = New List(Of Integer)
        ' GenerateReport is the task body and DoFinalWork runs after it. Both read the fields
        ' assigned above, so those assignments must stay ahead of this call.
        Call New ASyncTask(300).Run(AddressOf GenerateReport, AddressOf DoFinalWork)
    End Sub

    Private Sub DoFinalWork()
        ' Publishes the page that GenerateReport added, in the chosen format and extension, and
        ' keeps the returned bytes as the button's PDF.
        Me._pdf = PublishWithFileName(Me._send, Me._tipo, Me._extensao, Me.NomeReduzidoRelatorio)
        SaveRGPDLog(Me._idsAlunos)
    End Sub

    Private Sub GenerateReport()
        ' The professional and recurrent subsystem flags and the integer school year decide which
        ' students the service returns.
        Dim lstAlunosMaioresIdade As List(Of DALDTOs.DTOAlunosAtivosCC) = AlunosAtivosService.DaAlunosMaioresIdade(SubSistema.TemProfissional(), SubSistema.TemRecorrente(), anoLetivo.Inteiro)
        Dim dtAlunosMaioresIdade As DataTable = lstAlunosMaioresIdade.ToDataTable
        Dim rel As New Relatorios.Alunos.EB195(New Relatorios.Alunos.EB195.Construtor With {.IDRelatorio = Me.NomeReduzidoRelatorio, _
                                                                                            .AnoLetivo = anoLetivo.Texto})
        rel.AddSource(dtAlunosMaioresIdade)

        AddPage(rel, Me._tipo)
        Dim aluService As New InovarServices.EnsinoBasico.AlunoService
        ' Rows that share a process number collapse to one value here. Each value is then
        ' converted with CInteger to serve as a lookup key.
        Dim lstProcessos As List(Of String) = dtAlunosMaioresIdade.Distinct(Of String)("Processo")
        Dim lstFksAluno As List(Of Integer) = (From x In lstProcessos Select CInteger(x)).ToList
        ' Maps process numbers to student ids for the current school. Processes with no match add
        ' nothing, and an empty map leaves _idsAlunos empty.
        Dim dicFksAlunoIdsAlunos As IDictionary(Of Integer, Integer) = aluService.DaIdsAlunoPelosProcessos(lstFksAluno, appl.Escola.ID)
        If dicFksAlunoIdsAlunos.HasItems Then
            Me._idsAlunos.AddRange(dicFksAlunoIdsAlunos.Values)
        End If
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' When no student id was resolved, no log is written. Date of birth is the only field
        ' recorded as viewed.
        If idsAlunos.HasItems Then
            Dim lstCampos As New List(Of String) From {
                "Data de nascimento"
            }
            RGPD_Helper.SaveRGPDLog(
                RGPD_Helper.BuildLog(
                    Me._ip,
                    Me._vista,
                    InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList),
                    lstCampos,
                    Me._entUtilizador
                )
            )
        End If
    End Sub

End Class
