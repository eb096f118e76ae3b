Imports System.IO
Imports System.IO.Compression
Imports InovarMais.Core.Shared

Public Class PublicacaoTests

    ''' <summary>
    ''' An empty report with only a title is enough, because these tests check how pages are joined,
    ''' not what they contain.
    ''' </summary>
    Private Shared Function Relatorio(titulo As String) As Telerik.Reporting.Report
        Return New Telerik.Reporting.Report() With {.DocumentName = titulo}
    End Function

    <Fact>
    Public Sub Publish_junta_as_paginas_PDF_num_so_documento()
        Arranque.CriaContexto()
        Dim botao As New ButtonTelerik()
        botao.AddPage(Relatorio("um"))
        botao.AddPage(Relatorio("dois"))

        Dim pdf = botao.Publish(False, DownloadContentType.pdf, ".pdf", "", "EBTESTE")

        ' Opening in Import mode lets PdfSharp count the pages. The two one-page reports must
        ' arrive merged into a single two-page document.
        Using documento = PdfSharp.Pdf.IO.PdfReader.Open(New MemoryStream(pdf), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(2, documento.PageCount)
        End Using
    End Sub

    <Theory>
    <InlineData(DownloadContentType.doc, "pag_1.doc,pag_2.doc")>
    <InlineData(DownloadContentType.xls, "pag_1.xls,pag_2.xls")>
    Public Sub Publish_zipa_varias_paginas_Word_ou_Excel(formato As DownloadContentType, entradas As String)
        Arranque.CriaContexto()
        Dim botao As New ButtonTelerik()
        botao.AddPage(Relatorio("um"), formato)
        botao.AddPage(Relatorio("dois"), formato)

        ' The ".x" extension passed here does not name the entries: they are called pag_1 and
        ' pag_2, with the extension of the format.
        Dim zip = botao.Publish(False, formato, ".x", "", "EBTESTE")

        Using arquivo As New ZipArchive(New MemoryStream(zip))
            Assert.Equal(entradas.Split(","c), arquivo.Entries.Select(Function(e) e.FullName))
        End Using
    End Sub

    <Fact>
    Public Sub Publish_com_uma_so_pagina_Word_entrega_a_pagina_tal_como_esta()
        Arranque.CriaContexto()
        Dim botao As New ButtonTelerik()
        Dim pagina = botao.Export(Relatorio("um"), DownloadContentType.doc)
        botao.AddPage(pagina)

        ' A single Word page comes back as the very bytes Export produced, without being zipped.
        Assert.Equal(pagina, botao.Publish(False, DownloadContentType.doc, ".x", "", "EBTESTE"))
    End Sub

    <Theory>
    <InlineData("", "Não existem registos para imprimir.")>
    <InlineData("Sem alunos na turma.", "Sem alunos na turma.")>
    Public Sub Publish_sem_paginas_avisa_e_nada_entrega(avisoVazio As String, esperado As String)
        Arranque.CriaContexto()
        Dim botao As New ButtonTelerik()
        ' The empty array is the starting value, so Assert.Null below proves that Publish returned
        ' Nothing rather than never assigning a result.
        Dim entregue As Byte() = {}

        ' An empty warning text falls back to "Não existem registos para imprimir."; a text that
        ' is given is shown as it stands.
        Assert.Equal(esperado, AvisoDe(Sub() entregue = botao.Publish(False, DownloadContentType.pdf, ".pdf", avisoVazio, "EBTESTE")))
        Assert.Null(entregue)
    End Sub

    <Fact>
    Public Sub Publish_para_enquanto_mostra_avisos_e_segue_quando_os_avisos_se_escondem()
        Arranque.CriaContexto()
        Dim botao As New ButtonTelerik()
        botao.AddPage(Relatorio("um"))
        botao.AddWarning("Falta a data.")
        botao.AddWarning("Falta a data.")
        botao.AddWarning("Falta o docente.")
        Dim entregue As Byte() = {}

        ' The duplicate warning is shown once, and distinct warnings are joined with vbCrLf in the
        ' order they were added.
        Assert.Equal("Falta a data." & vbCrLf & "Falta o docente.", AvisoDe(Sub() entregue = botao.Publish(False, DownloadContentType.pdf, ".pdf", "", "EBTESTE")))
        Assert.Null(entregue)

        ' The warnings shown went with their pages; a hidden warning doesn't stop the next page.
        botao.AddPage(Relatorio("um"))
        botao.AddWarning("Falta a data.")
        botao.HideWarningMessage()
        Assert.Null(AvisoDe(Sub() entregue = botao.Publish(False, DownloadContentType.pdf, ".pdf", "", "EBTESTE")))
        Assert.NotEmpty(entregue)
    End Sub

End Class
