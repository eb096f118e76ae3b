Imports InovarMais.Core.Shared

Partial Public Class ButtonReport_Profissional_Telerik

    ''' <summary>As ButtonTelerik's, with send optional: an omitted send sends the file to the user.</summary>
    Public Overloads Function PublishWithFileName(rpt As Telerik.Reporting.Report, Optional send As Boolean = True, Optional format As DownloadContentType = DownloadContentType.PDF, Optional extension As String = ".pdf", Optional fileName As String = "") As Byte()
        Return MyBase.PublishWithFileName(rpt, send, format, extension, fileName)
    End Function

End Class
