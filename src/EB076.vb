' Prints a school-wide report for the current school year and school, titled in the tooltip. A
' click opens the pre-print dialog with a PDF/Excel choice. The callback loads rows through the
' shared ImpressoesServiceNovoLayout instance, maps them to typed rows, binds them to the report
' and publishes it, keeping the bytes in PDF. The wait cursor is shown while this runs.
Imports InovarDal
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports sd = InovarServices.EnsinoBasico

Public Class EB076
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' One service instance is created per button and reused by every GeraReport call.
    ''' </summary>
    Private ServicoImpressoes As New sd.ImpressoesServiceNovoLayout()


    Public Sub New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB076")
        ButtonToolTip = "Imprimir Horário de Atendimento dos Directores de Turma"


        SetActionToPrintClick(AddressOf Print)
    End Sub


    ''' <summary>
    ''' Passed to PublishWithFileName in GeraReport; keeps the last value set by Print(send).
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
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
            ' Returns ButtonText as set in the constructor, without passing it through the helper
            ' again.
            Return ButtonText

        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As sd.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every flag is False, so no selection is declared as needed.
            Dim l = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                l(CType(item, ReportDataNeeded)) = False
            Next
            Return l
        End Get
    End Property

    ''' <summary>
    ''' No selection check: the dialog opens directly.
    ''' </summary>
    Private Sub Print()
        PrePrint.Open(AddressOf GeraReport, Tuple.Create(PrePrint.Opcao.PDF_Excel, New Object() {}))
    End Sub


    Private Sub GeraReport(data As PrePrintDTO)
        Dim mySession As SessionHelper = SessionHelper.GetFromSession()
        Dim myApp As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' Rows are chosen by the session's school year number and the application's school id.
        Dim result = ServicoImpressoes.ImprimirMapa076(mySession.AnoLectivo.Inteiro, myApp.Escola.ID)
        Dim cst As New Relatorios.Alunos.EB076.Construtor() With {.IDRelatorio = "EB076",
                                                                  .AnoLetivo = mySession.AnoLectivo.Texto}

        Dim rpt As New Relatorios.Alunos.EB076(cst)

        Dim dados = result.ToTypedList(Of Relatorios.Alunos.EB076.Formula)()
        rpt.SetToReport(dados)
        _pdf = PublishWithFileName(rpt, _send, data.Formato, "", Me.NomeReduzidoRelatorio)
        ' The cursor returns to Default only after publishing finishes.
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

End Class
