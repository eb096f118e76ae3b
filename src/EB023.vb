' Prints the general list of the chosen classes, in PDF, DOC or Excel, in one of two layouts.
' Print() opens the pre-print dialog with class selection, format choice and the signatures
' option. The dialog calls Imprimir, which loads a DataTable for the chosen classes, converts it
' to typed rows and passes them to ImprimeMapa023 together with a Construtor carrying the school
' year and report id. That method picks the EB023A layout when the signatures option is on,
' otherwise EB023, and stores the published bytes in _PDF.
Imports Relatorios.Alunos.Resources
Imports MembershipRolesProfiles.RGPD
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Dates
Imports InovarMais.Core.Extensions.Data
Imports Gizmox.WebGUI.Forms

Public Class EB023 : Inherits ButtonTelerik : Implements IAmReportButton

    Private _send As Boolean = True
    Private _PDF() As Byte
    Public Overloads ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB023")
        ButtonToolTip = "Lista geral de turmas"
        SetActionToPrintClick(AddressOf Print)
    End Sub
    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Returns the button text as is, without the PrintHelper step used in the other
            ' buttons.
            Return ButtonText
        End Get
    End Property
    Public Overloads Sub Print()

        Dim retryWithoutBackground As Boolean = False
        Dim assinaturas As String = "Com assinaturas"

        ' The ComRubrica option gets the label "Com assinaturas" and the retry flag False; the
        ' user's choice arrives as data.ComRubrica.
        PrePrint.Open(AddressOf Imprimir,
                      New Tuple(Of PrePrint.Opcao, Object())(PrePrint.Opcao.EscolheTurmas, {True}),
                      New Tuple(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, {}),
                      New Tuple(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComRubrica, {assinaturas, retryWithoutBackground}))
    End Sub
    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every flag is False, because the classes come from the dialog rather than from
            ' session data.
            For Each op As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(op) = False
            Next
            Return d
        End Get
    End Property
    Private Sub Imprimir(data As PrePrintDTO)

        Cursor = Cursors.WaitCursor

        ' Created only to read the session school year for the header.
        Dim dt As New DTOReport

        Dim svcImpressoes As New InovarServices.EnsinoBasico.ImpressoesService
        Dim table As DataTable = svcImpressoes.ImprimirMapa023(data.TurmasEscolhidas)

        Dim construtor = New Relatorios.Alunos.EB023.Construtor
        construtor.AnoLetivo = dt.MySession.AnoLectivo.Texto
        construtor.IDRelatorio = NomeReduzidoRelatorio

        Dim items = table.ToTypedList(Of Relatorios.Alunos.EB023.Formula)

        ImprimeMapa023(construtor, items, data.Formato, data.Extensao, data.ComRubrica)

        ' The table is disposed only after its rows have been copied into the typed list.
        table.Dispose()

        Cursor = Cursors.Default
    End Sub
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Private Sub ImprimeMapa023(construtor As Relatorios.Alunos.EB023.Construtor, items As List(Of Relatorios.Alunos.EB023.Formula), formato As DownloadContentType, extensao As String, isEB023A As Boolean)
        ' Both branches bind the same rows and publish under the same name; only the report class
        ' differs.
        If isEB023A Then
            Dim reportToPrint As New Relatorios.Alunos.EB023A.Relatorio(construtor)
            reportToPrint.SetToReport(items)
            _PDF = PublishWithFileName(reportToPrint, _send, formato, extensao, NomeReduzidoRelatorio)
        Else
            Dim reportToPrint As New Relatorios.Alunos.EB023.Relatorio(construtor)
            reportToPrint.SetToReport(items)
            _PDF = PublishWithFileName(reportToPrint, _send, formato, extensao, NomeReduzidoRelatorio)
        End If
    End Sub
End Class
