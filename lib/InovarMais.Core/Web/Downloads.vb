Imports System.Configuration
Imports System.IO
Imports InovarMais.Core.Shared

Namespace InovarMais.Core.Web

    ''' <summary>
    ''' What the host did with a finished file: it is written to the download folder named by the
    ''' appSettings key "PastaDownloads" (the working folder's "Downloads" when the key is absent).
    ''' </summary>
    Public Module Downloads

        Public Function DownloadFolder() As String
            Dim folder As String = ConfigurationManager.AppSettings("PastaDownloads")
            If String.IsNullOrWhiteSpace(folder) Then folder = Path.Combine(Environment.CurrentDirectory, "Downloads")
            Directory.CreateDirectory(folder)
            Return folder
        End Function

        ''' <summary>Writes the content under the file name into the download folder; returns the full path.</summary>
        Public Function SaveDownload(ByVal content As Byte(), ByVal fileName As String, ByVal tipo As DownloadContentType) As String
            ' A name with a date or school year (dd/MM/yyyy, 2026/2027) keeps all of it, as a browser kept it.
            Dim name As String = If(String.IsNullOrWhiteSpace(fileName), Guid.NewGuid().ToString("N"), fileName)
            For Each c In Path.GetInvalidFileNameChars().Concat({"\"c})
                name = name.Replace(c, "_"c)
            Next
            Dim target As String = Path.Combine(DownloadFolder(), name)
            File.WriteAllBytes(target, If(content, New Byte() {}))
            Return target
        End Function

        Public Function SaveDownload(ByVal content As Stream, ByVal fileName As String, ByVal tipo As DownloadContentType) As String
            Return SaveDownload(Global.InovarMais.Core.Extensions.Streams.ToByteArray(content), fileName, tipo)
        End Function

    End Module

End Namespace
