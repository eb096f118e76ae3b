' Queues exported report outputs as named streams and delivers them together as one file. Pages
' come in through the AddPage overloads, as raw bytes, as streams or as Crystal ReportDocuments
' run through Export. Every Publish overload ends in the six-argument Publish, which merges or
' zips the queue by format and then either sends the file or publishes it on the bus. The queue
' and the warning switch are instance state, so all pages added before a Publish are delivered by
' it.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarServices

Public Class ButtonReport
    Inherits ButtonReportGUI


    Private pPages As List(Of Tuple(Of String, Stream)) = New List(Of Tuple(Of String, Stream))()
    ''' <summary>
    ''' Only controls the message shown when Publish finds no pages; it never stops a publish that
    ''' has pages.
    ''' </summary>
    Private pShowWarning As Boolean = True

    ''' <summary>
    ''' Names the page from its position at add time: with two pages queued, the new one becomes
    ''' pag_3.
    ''' </summary>
    Public Sub AddPage(stream As Stream)
        pPages.Add(Tuple.Create("pag_" & CStr(pPages.Count + 1), stream))
    End Sub

    Public Sub AddPage(page As Byte())
        AddPage(New MemoryStream(page))
    End Sub

    ''' <summary>
    ''' Numbers continue from the current count, so with two pages queued, three new streams become
    ''' pag_3, pag_4 and pag_5.
    ''' </summary>
    Public Sub AddPages(stream As IEnumerable(Of Stream))
        Dim index = pPages.Count
        For Each item In stream
            index = index + 1
            pPages.Add(Tuple.Create("pag_" & CStr(index), item))
        Next
    End Sub

    ''' <summary>
    ''' Export returns Nothing for formats other than pdf, doc and xls, and that Nothing is queued
    ''' as the page's stream.
    ''' </summary>
    Public Sub AddPage(rpt As ReportDocument, format As DownloadContentType)
        pPages.Add(Tuple.Create("pag_" & CStr(pPages.Count + 1), Export(rpt, format)))
    End Sub

    Public Sub AddPage(rpt As ReportDocument, format As DownloadContentType, name As String)
        pPages.Add(Tuple.Create(name, Export(rpt, format)))
    End Sub

    Public Function Publish(rpt As ReportDocument, send As Boolean, Optional multiplePDFs As Boolean = False) As Byte()
        Return Publish(rpt, send, DownloadContentType.pdf, ".pdf", multiplePDFs)
    End Function

    Public Function Publish(rpt As ReportDocument, send As Boolean, preConfigs As PrePrintDTO, Optional multiplePDFs As Boolean = False) As Byte()
        Return Publish(rpt, send, preConfigs.Formato, preConfigs.Extensao, multiplePDFs)
    End Function

    Public Function Publish(rpt As ReportDocument, send As Boolean, format As DownloadContentType, extension As String, Optional multiplePDFs As Boolean = False) As Byte()
        AddPage(rpt, format)
        Return Publish(send, format, extension, "", multiplePDFs)
    End Function

    Public Function Publish(send As Boolean, preConfigs As PrePrintDTO, Optional multiplePDFs As Boolean = False) As Byte()
        Return Publish(send, preConfigs.Formato, preConfigs.Extensao, "", multiplePDFs)
    End Function

    Public Function Publish(send As Boolean, preConfigs As PrePrintDTO, emptyWarning As String, Optional multiplePDFs As Boolean = False) As Byte()
        Return Publish(send, preConfigs.Formato, preConfigs.Extensao, emptyWarning, multiplePDFs)
    End Function

    Public Function PublishWithFileName(send As Boolean, preConfigs As PrePrintDTO, nomeFicheiro As String) As Byte()
        Return Publish(send, preConfigs.Formato, preConfigs.Extensao, "", False, nomeFicheiro)
    End Function

    ''' <summary>
    ''' The result's format and extension follow the page count. A single doc or xls page is sent as
    ''' is, while several pages are zipped with entries of the requested extension and the result
    ''' becomes zip. Other formats leave content Nothing.
    ''' </summary>
    Public Function Publish(send As Boolean, format As DownloadContentType, [extension] As String, Optional emptyWarning As String = "", Optional multiplePDFs As Boolean = False, Optional nomeFicheiro As String = "") As Byte()
        ' Without IAmReportButton there is no default file name, so the method returns before
        ' touching the queue.
        Dim imprime = TryCast(Me, IAmReportButton)
        If imprime Is Nothing Then Return Nothing
        Dim content As Byte() = Nothing

        ' Drops only null entries; an entry whose stream is Nothing stays in the queue.
        pPages.RemoveAll(Function(x) x Is Nothing)

        If pPages.Any = False Then
            If pShowWarning Then
                If emptyWarning = "" Then
                    MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
                Else
                    MyMsg.W(emptyWarning)
                End If
            End If

            Return Nothing
        End If

        If format = DownloadContentType.pdf Then
            ' Zipping needs both the flag and at least two pages; a single page falls through to
            ' the merge, which still yields one PDF.
            If multiplePDFs AndAlso pPages.Count > 1 Then
                content = Zip.CompressStreamsToByteArray(pPages, ".pdf")
                format = DownloadContentType.zip
                extension = ".zip"
            Else
                content = Utils.JuntarVariosPDFsNumSo(Me, pPages.Select(Function(x) x.Item2).ToList, False)
                extension = ".pdf"
            End If
        ElseIf format = DownloadContentType.doc Then
            If pPages.Count = 1 Then
                content = pPages.FirstOrDefault.Item2.ToByteArray
                format = DownloadContentType.doc
                extension = ".doc"
            Else
                content = Zip.CompressStreamsToByteArray(pPages, ".doc")
                format = DownloadContentType.zip
                extension = ".zip"
            End If
        ElseIf format = DownloadContentType.xls Then
            If pPages.Count = 1 Then
                content = pPages.FirstOrDefault.Item2.ToByteArray
                format = DownloadContentType.xls
                extension = ".xls"
            Else
                content = Zip.CompressStreamsToByteArray(pPages, ".xls")
                format = DownloadContentType.zip
                extension = ".zip"
            End If
        End If

        ' A blank or whitespace nomeFicheiro falls back to the report's short name.
        Dim nomeFinal = If(String.IsNullOrWhiteSpace(nomeFicheiro), imprime.NomeReduzidoRelatorio, nomeFicheiro)
        ' When sending, SendFile gets the name plus the extension and the method returns Nothing.
        ' Otherwise an ImprimeRelatorio message for this session carries the bytes, which are also
        ' returned.
        If send Then
            SendFile(content, nomeFinal & extension, format)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, content, nomeFinal, extension, format))
        End If

        ' The early returns above skip this call, so a call made without IAmReportButton leaves
        ' its pages queued.
        pPages.Clean()

        Return If(send, Nothing, content)
    End Function

    Public Function Export(rpt As ReportDocument, format As DownloadContentType) As Stream
        Select Case format
            Case DownloadContentType.pdf
                Return rpt.ExportToStream(ExportFormatType.PortableDocFormat)
            Case DownloadContentType.doc
                Return rpt.ExportToStream(ExportFormatType.WordForWindows)
            Case DownloadContentType.xls
                Return rpt.ExportToStream(ExportFormatType.Excel)
        End Select

        Return Nothing
    End Function

    Public Sub SendFileWithFilename(rpt As ReportDocument, filename As String, format As DownloadContentType, Optional folhaEmBrancoParaSeparar As Boolean = False)

        Dim exportFormat = ExportFormatType.PortableDocFormat
        Select Case format
            Case DownloadContentType.doc : exportFormat = ExportFormatType.WordForWindows
            Case DownloadContentType.xls : exportFormat = ExportFormatType.Excel
        End Select

        ' Only a PDF with separator pages is run through JuntarVariosPDFsNumSo; every other case
        ' exports with the type from ToCrystalFormat.
        If folhaEmBrancoParaSeparar AndAlso format = DownloadContentType.pdf Then
            Dim content As Byte() = InovarServices.GLOBAL_.UtilService.JuntarVariosPDFsNumSo(
                                    New Stream() {rpt.ExportToStream(exportFormat)},
                                    folhaEmBrancoParaSeparar,
                                    True)
            SendFile(content, filename, format)
        Else
            SendFile(rpt.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(format)), filename, format)
        End If
    End Sub

    Public Sub HideWarningMessage()
        pShowWarning = False
    End Sub
    Public Sub ShowWarningMessage()
        pShowWarning = True
    End Sub
    ''' <summary>
    ''' After disposal the queue is Nothing, so a later AddPage or Publish call throws
    ''' NullReferenceException.
    ''' </summary>
    Private Sub ButtonReport_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        pPages = Nothing
    End Sub

End Class
