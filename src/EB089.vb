' Provides the print button for a statistical map of absences over a date range within the current
' school year. It needs no class or other selection, so Print goes straight to a date dialog with
' its combo hidden. The callback, Imprime, queries the service with both dates and the school year
' number, fills the report and publishes it in the chosen format. The published bytes go to _pdf,
' and the data table is disposed afterwards.
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data

Public Class EB089 : Inherits ButtonTelerik : Implements IAmReportButton
    Dim _send As Boolean = True

    Dim _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB089")
        ButtonToolTip = "Mapa estatístico de faltas por ano letivo"
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property
    Public Sub [Print](ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CursoEFA}
        End Get
    End Property

    ''' <summary>
    ''' Every entry is False, because the report works only from the dates and the session's school
    ''' year.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each name As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                data(name) = False
            Next
            Return data
        End Get
    End Property
    Private Sub Print()
        Dim form = New JDataInicioDataTermo With {._MostraCmb = False, .DatasEscolhidas = AddressOf Imprime}
        form.PopulateForm("Faltas por Ano Lectivo", "")
        form.ShowDialog()
    End Sub
    Private Sub Imprime(dataInicio As Date, dataTermo As Date, formato As InovarMais.Core.Shared.DownloadContentType)
        Me.Cursor = Cursors.WaitCursor

        ' The query uses the integer form of the school year, while the report caption shows only
        ' the date range.
        Dim tabela = New ImpressoesService().ImprimirMapa089(dataInicio, dataTermo, SessionHelper.GetFromSession().AnoLectivo.Inteiro)
        Dim construtor = New Relatorios.Alunos.EB089.Construtor With {
                       .DataXaY = $"De {dataInicio.To_ddmmyyyy_ZeroPadded} Até {dataTermo.To_ddmmyyyy_ZeroPadded}",
                       .IDRelatorio = NomeReduzidoRelatorio
                       }
        Dim relatorio = New Relatorios.Alunos.EB089(construtor)

        Dim formulas = tabela.ToTypedList(Of Relatorios.Alunos.EB089.Formula)
        relatorio.AddSource(formulas)

        ' PDF gets .pdf and any other format gets .xlsx, unlike EB088, which uses .xls.
        _pdf = PublishWithFileName(relatorio, _send, formato, If(formato = InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", ".xlsx"), NomeReduzidoRelatorio)
        tabela.Dispose()

        Me.Cursor = Cursors.Default
    End Sub


End Class
