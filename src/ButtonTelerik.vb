' Collects report pages as streams, together with queued warning texts, and delivers them as one
' file. Pages come in as raw bytes, as streams or as Telerik reports exported by Export. The
' Publish and PublishWithFileName overloads all end in the six-argument Publish. That method first
' checks the warnings, then merges PDFs or zips several doc or xls pages, and finally previews,
' sends or bus-publishes the result. Pages, warnings and the warning switch are instance state,
' kept between calls until a Publish consumes them.
Imports System.IO
Imports InovarMais.Core
Imports InovarMais.Reporting
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared

Public Class ButtonTelerik
    Inherits ButtonReportGUI

    Private pPages As List(Of Stream) = New List(Of Stream)()
    ''' <summary>
    ''' When false, queued warnings no longer block Publish and the empty-queue message is not
    ''' shown.
    ''' </summary>
    Private pShowWarning As Boolean = True
    Private pWarnings As List(Of String) = New List(Of String)()

    ''' <summary>
    ''' Disposes every queued stream before replacing the list, so pages dropped this way cannot be
    ''' published later. Does nothing once disposal has set the list to Nothing.
    ''' </summary>
    Public Sub ClearPages()
        If pPages Is Nothing = False Then
            For Each page In pPages
                page.Dispose()
            Next
            pPages = New List(Of Stream)()
        End If
    End Sub

    ''' <summary>
    ''' Null or empty arrays are ignored. Through the report overloads, this also covers Export
    ''' returning Nothing for unsupported formats.
    ''' </summary>
    Public Sub AddPage(page As Byte())
        If page Is Nothing = False AndAlso page.Length <> 0 Then
            pPages.Add(New MemoryStream(page))
        End If
    End Sub

    ''' <summary>
    ''' Streams are queued unchecked; null ones are removed later by Publish.
    ''' </summary>
    Public Sub AddPage(page As Stream)
        pPages.Add(page)
    End Sub

    Public Sub AddPage(rpt As Report)
        AddPage(rpt, DownloadContentType.pdf, False)
    End Sub

    ''' <summary>
    ''' Export returns bytes, so this goes through the byte-array overload and skips empty results;
    ''' comRodape only matters for xls.
    ''' </summary>
    Public Sub AddPage(rpt As Report, format As DownloadContentType, Optional comRodape As Boolean = False)
        AddPage(Export(rpt, format, comRodape))
    End Sub

    ''' <summary>
    ''' Queued warnings stop the next Publish for as long as warnings are shown; that Publish drops them.
    ''' </summary>
    Public Sub AddWarning(text As String)
        pWarnings.Add(text)
    End Sub

    Public Function Publish(rpt As Report, send As Boolean) As Byte()
        Return Publish(rpt, send, DownloadContentType.pdf, ".pdf")
    End Function

    Public Function Publish(rpt As Report, send As Boolean, preConfigs As PrePrintDTO) As Byte()
        Return Publish(rpt, send, preConfigs.Formato, preConfigs.Extensao)
    End Function

    Public Function Publish(rpt As Report, send As Boolean, format As DownloadContentType, extension As String) As Byte()
        AddPage(rpt, format, False)
        Return Publish(send, format, extension)
    End Function

    Public Function Publish(send As Boolean) As Byte()
        Return Publish(send, DownloadContentType.pdf, ".pdf")
    End Function

    Public Function Publish(send As Boolean, preConfigs As PrePrintDTO) As Byte()
        Return Publish(send, preConfigs.Formato, preConfigs.Extensao)
    End Function

    Public Function Publish(send As Boolean, preConfigs As PrePrintDTO, emptyWarning As String) As Byte()
        Return Publish(send, preConfigs.Formato, preConfigs.Extensao, emptyWarning)
    End Function

    ''' <summary>
    ''' Uses the report's short name from IAmReportButton as the file name. Without that interface
    ''' it returns Nothing and leaves pages and warnings queued.
    ''' </summary>
    Public Function Publish(send As Boolean, format As DownloadContentType, extension As String, Optional emptyWarning As String = "", Optional folhaEmBrancoParaSeparar As Boolean = False) As Byte()
        Dim imprime = TryCast(Me, IAmReportButton)
        If imprime Is Nothing Then Return Nothing

        Return Publish(send, format, extension, emptyWarning, imprime.NomeReduzidoRelatorio, folhaEmBrancoParaSeparar)
    End Function

    Public Function PublishWithFileName(send As Boolean, preConfigs As PrePrintDTO, fileName As String) As Byte()
        Return PublishWithFileName(send, preConfigs.Formato, preConfigs.Extensao, fileName, preConfigs.FolhaEmBrancoSeparar)
    End Function

    Public Function PublishWithFileName(rpt As Report, send As Boolean, format As DownloadContentType, extension As String, fileName As String) As Byte()
        AddPage(rpt, format, False)
        Return PublishWithFileName(send, format, extension, fileName)
    End Function

    ''' <summary>
    ''' Passes an empty emptyWarning, so an empty queue shows the default message.
    ''' </summary>
    Public Function PublishWithFileName(send As Boolean, format As DownloadContentType, extension As String, fileName As String, Optional folhaEmBrancoParaSeparar As Boolean = False) As Byte()
        Return Publish(send, format, extension, "", fileName, folhaEmBrancoParaSeparar)
    End Function

    Public Function Publish(send As Boolean, format As DownloadContentType, extension As String, emptyWarning As String, fileName As String, Optional folhaEmBrancoParaSeparar As Boolean = False) As Byte()
        ' Any queued warning aborts publishing and shows the distinct texts joined by line breaks;
        ' the warnings and the queued pages are then dropped, so the next print starts afresh.
        ' With warnings hidden the queue is emptied and publishing continues.
        If pShowWarning AndAlso pWarnings.Count > 0 Then
            MyMsg.W(pWarnings.Distinct.ToList(), vbCrLf)
            pWarnings = New List(Of String)()
            ClearPages()
            Return Nothing
        Else
            pWarnings = New List(Of String)()
        End If

        Dim content As Byte() = Nothing
        pPages.RemoveAll(Function(x) x Is Nothing)

        ' An empty queue returns Nothing; the warnings were already cleared above.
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

        ' Every PDF page is merged into one file, never zipped; folhaEmBrancoParaSeparar is handed
        ' to the merge.
        If format = DownloadContentType.pdf Then
            content = Utils.JuntarVariosPDFsNumSo(Me, pPages, folhaEmBrancoParaSeparar)
            extension = ".pdf"
        ElseIf format = DownloadContentType.doc Then
            ' One doc or xls page goes out unchanged; two or more are zipped and the result is
            ' switched to zip.
            If pPages.Count = 1 Then
                content = pPages.First.ToByteArray()
                format = DownloadContentType.doc
                extension = ".doc"
            Else
                content = Zip.CompressStreamsToByteArray(pPages, ".doc")
                format = DownloadContentType.zip
                extension = ".zip"
            End If
        ElseIf format = DownloadContentType.xls Then
            If pPages.Count = 1 Then
                content = pPages.First.ToByteArray()
                format = DownloadContentType.xls
                extension = ".xls"
            Else
                content = Zip.CompressStreamsToByteArray(pPages, ".xls")
                format = DownloadContentType.zip
                extension = ".zip"
            End If
        End If

        ' When sending, a PDF is shown in a JShowFile preview dialog titled with the file name
        ' instead of going through SendFile, and the method then returns Nothing. The bus path
        ' returns the bytes.
        If send Then
            If format = DownloadContentType.pdf Then
                Using prev As New JShowFile
                    prev.Populate("Pré-visualização: " & fileName, fileName & extension, content)
                    prev.ShowDialog()
                End Using
            Else
                SendFile(content, fileName & extension, format)
            End If
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, content, fileName, extension, format))
        End If

        ' The warning and empty-queue returns skip this call; the warning path empties the queue
        ' with ClearPages instead.
        pPages.Clean()

        Return If(send, Nothing, content)
    End Function

    ''' <summary>
    ''' Only pdf, doc and xls are exported: doc as Word 2007, and xls as Excel 97 with comRodape
    ''' passed along. Other formats return Nothing.
    ''' </summary>
    Public Function Export(rpt As Report, format As DownloadContentType, Optional comRodape As Boolean = False) As Byte()
        If format = DownloadContentType.pdf Then
            Return rpt.ToPDF()
        ElseIf format = DownloadContentType.doc Then
            Return rpt.ToWord2007()
        ElseIf format = DownloadContentType.xls Then
            Return rpt.ToExcel97(comRodape)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Also lets Publish discard queued warnings silently instead of aborting.
    ''' </summary>
    Public Sub HideWarningMessage()
        pShowWarning = False
    End Sub
    Public Sub ShowWarningMessage()
        pShowWarning = True
    End Sub
    ''' <summary>
    ''' After disposal the list is Nothing; ClearPages tolerates that, but AddPage and Publish can
    ''' dereference it.
    ''' </summary>
    Private Sub ButtonTelerik_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        pPages = Nothing
    End Sub

End Class
