''' <summary>
''' Builds a one-row error-text report and exports it as a PDF or Word stream, optionally also
''' writing the PDF to a file. The text-only overload fills a four-column DataTable with the message
''' in Observacoes and binds it to the report's first table. The path overload calls it for PDF,
''' copies the stream into memory and saves the same bytes to disk.
''' </summary>
Public Class EB068
    Inherits InovarMais.Core.Web.UserControlBase


    Public Function GenerateReport(path As String, text As String) As IO.Stream
        Dim pdf As IO.Stream = GenerateReport(text, InovarMais.Core.Shared.DownloadContentType.PDF)
        Try

            ' The whole PDF is read into a byte array, then the export stream is closed and
            ' replaced by a MemoryStream over those bytes, so the returned stream starts at
            ' position zero with the same content written to the file.
            Dim Length As Integer = Convert.ToInt32(pdf.Length)
            Dim b As Byte() = New [Byte](Length - 1) {}
            pdf.Read(b, 0, Length)
            pdf.Close()
            pdf.Dispose()
            pdf = New IO.MemoryStream(b)
            ' FileMode.Create overwrites any existing file at path.
            Using fs As New IO.FileStream(path, IO.FileMode.Create, IO.FileAccess.ReadWrite)
                fs.Write(b, 0, b.Length)
                fs.Flush()
            End Using


        Catch
        End Try
        Return pdf
    End Function
    Public Function GenerateReport(text As String, formato As InovarMais.Core.Shared.DownloadContentType) As IO.Stream
        Using dt As New DataTable
            dt.Columns.Add("Tipo", GetType(String))
            dt.Columns.Add("Processo", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Observacoes", GetType(String))
            dt.AcceptChanges()
            ' The single row has empty Tipo and Nome and Processo 0; only Observacoes carries the
            ' text.
            dt.Rows.Add("", 0, "", text)
            dt.AcceptChanges()

            Using cp = New EB068_Relatorio_Erros_Texto
                cp.Database.Tables(0).SetDataSource(dt)

                ' Any format other than PDF or WORD yields Nothing.
                If formato = InovarMais.Core.Shared.DownloadContentType.PDF Then
                    Return cp.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
                ElseIf formato = InovarMais.Core.Shared.DownloadContentType.WORD Then
                    Return cp.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
                Else
                    Return Nothing
                End If
            End Using

        End Using

    End Function
    Public Sub OpenFile(path As String, name As String)
        SendFile(path, name, InovarMais.Core.Shared.DownloadContentType.PDF)
    End Sub
    Public Sub PrintByInovarTest(formato As InovarMais.Core.Shared.DownloadContentType)
        GenerateReport("Teste Inovar", formato)
    End Sub
End Class
