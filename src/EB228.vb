' Builds a spreadsheet listing students who are new this year (no enrolment in the previous year)
' and students who attended last year but have no enrolment this year, then sends it to the user
' as an Excel download. Print reads the current school year and the TemProfissional configuration
' flag on the calling side. It hands them to an ASyncTask together with two delegates: Imprime,
' which fills _pdf from the EB228 service, and FinishPrint, which publishes _pdf on the Bus.
Imports Telerik.Reporting
Imports System.ComponentModel
Imports InovarServices
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms

Public Class EB228 : Inherits ButtonTelerik : Implements IAmReportButton


    Private _send As Boolean = True

    ''' <summary>
    ''' Filled by Imprime and published by FinishPrint with an .xlsx extension and Excel content
    ''' type, so despite the property name it carries spreadsheet bytes.
    ''' </summary>
    Private _pdf() As Byte

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(Optional fromRelatorios As Boolean = False)
        Dim SH = SessionHelper.GetFromSession()
        ' The turma autofill runs only when fromRelatorios is False, which is the default.
        If Not fromRelatorios Then
            SH.Report.TurmasAutoFill()
        End If
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB228")
        ButtonToolTip = "Lista dos alunos novos (sem matrícula no ano anterior) e dos que frequentaram no ano transato e não têm matrícula no ano atual (exportação para Excel)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Applies the same naming helper to the current ButtonText, which was itself produced
            ' by that helper in the constructor.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim temp As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value is set to False, so this report asks for no turma or
            ' student selection.
            For Each i As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                temp(i) = False
            Next
            Return temp
        End Get
    End Property


    Private Sub Print()
        Dim SH = SessionHelper.GetFromSession
        ' Session and configuration values are read here and passed in as arguments, so Imprime
        ' works only with the captured year and flag.
        Dim _config = ApplicationHelper.GetFromApplication().Config
        Dim anoLetivoAtual As Integer = SH.AnoLectivo.Inteiro
        Dim temProfissional As Boolean = _config.TemProfissional

        Dim pt As New ASyncTask
        pt.Run(Sub()
                   Imprime(anoLetivoAtual, temProfissional)
               End Sub, Sub()
                            FinishPrint()
                        End Sub)
    End Sub

    Private Sub Imprime(ByVal anoLetivoAtual As Integer, ByVal temProfissional As Boolean)

        Me.Cursor = Cursors.WaitCursor

        ' The year is an integer, for example 2024, taken from SH.AnoLectivo.Inteiro.
        _pdf = InovarServices.EnsinoBasico.Impressao.EB228.Imprime(anoLetivoAtual, temProfissional)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FinishPrint()
        Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, ".xlsx", DownloadContentType.Excel))
    End Sub


End Class
