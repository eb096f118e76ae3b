' Provides the school-textbooks report button, which delegates rendering to the service-side
' EB135m printer. A click opens PrePrint with PDF/Excel and textbook-discipline options. The
' callback saves format, extension and the without-textbook flag, then an ASyncTask runs
' BuildReport and FinishPrint on one DTOReport. BuildReport reads the year, discipline and
' professional selections from the session and adds the returned stream as a page. FinishPrint
' hands the pages to the base class for delivery and keeps the bytes for the PDF property.
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico.Impressao
Imports ManuaisEscolares.Services
Imports InovarMais.Core
Imports InovarMais.Core.Shared

Public Class EB135m
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _extensao As String
    Private _tipo As DownloadContentType
    Private _imprimirDisciplinasSemManual As Boolean

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(val) = False
            Next
            ' Only student data is requested; every other ReportDataNeeded value stays False.
            res(ReportDataNeeded.Aluno) = True
            Return res
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            'Todos os niveis
            Return {}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            ' Returns Nothing until FinishPrint has completed at least once.
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' FinishPrint reads the flag after the dialog and the task, so it has to be set before Print()
    ''' runs.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_Excel, PrePrint.Opcao.DisciplicasComManual)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        _extensao = data.Extensao
        ' Kept in fields because BuildReport, running later on the task, reads them.
        _tipo = data.Formato
        _imprimirDisciplinasSemManual = data.ImprimirDisciplinasSemManuais
        ' PrePrintConfis carries the dialog choices through to FinishPrint, which passes them to
        ' PublishWithFileName.
        Dim p As New DTOReport With {.PrePrintConfis = data}
        Dim thread As New ASyncTask(300)
        thread.Run(AddressOf BuildReport, p, AddressOf FinishPrint, p)
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        ' The base class decides between sending and publishing using _send, and the bytes it
        ' returns are kept for the PDF property.
        _pdf = MyBase.PublishWithFileName(_send, param.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub

    Private Sub BuildReport(param As DTOReport)
        Dim service As New ManuaisGeral
        Dim anos = param.MySession.Report.AnosManuaisEscolares
        Dim SelectedList = param.MySession.Report.DisciplinasManuaisEscolares
        Dim profissional = param.MySession.Report.Reporting_PDF_ManuaisProfissional
        Dim m As New InovarServices.EnsinoBasico.Impressao.EB135m
        ' Years and disciplines come straight from the session's report selections. The school
        ' year is passed both as a number and as text.
        Dim stream = m.Print(New InovarServices.EnsinoBasico.Impressao.EB135m.Input With {.ContentType = _tipo, .Anos = param.MySession.Report.AnosManuaisEscolares,
                                                    .ImprimirDisciplinasSemManual = _imprimirDisciplinasSemManual,
                                                    .ListaDisciplinas = SelectedList,
                                                    .AnoLetivo = param.MySession.AnoLectivo.Inteiro, .AnoLetivoTexto = param.MySession.AnoLectivo.Texto,
                                                    .Profissional = profissional})
        ' Adds the service's output to the base class's pages, which FinishPrint then publishes.
        AddPage(stream)
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB135M")
        ButtonToolTip = "Manuais escolares"
        SetActionToPrintClick(AddressOf Print)
    End Sub

End Class
