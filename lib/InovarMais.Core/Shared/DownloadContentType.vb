Namespace InovarMais.Core.Shared

    ''' <summary>
    ''' What kind of file a finished report is, as handed to the host for download.
    ''' </summary>
    Public Enum DownloadContentType
        PDF = 0
        Word = 1
        Doc = Word
        WordForWindows = Word
        MSWord = Word
        Excel = 2
        xls = Excel
        Excel5 = Excel
        ExcelBinary = Excel
        Zip = 3
        xlsx = 4
        ExcelOPENXML = xlsx
        Docx = 5
        WordOPENXML = Docx
        Csv = 6
        Octectstream = 7
        GenericContent = Octectstream
        Attachment = 8
        PdfDoc = PDF
        PDFFromHtml = PDF
    End Enum

    ''' <summary>The applications (school systems) a record or a setting belongs to.</summary>
    Public Enum AppItem
        EnsinoBasico = 1
        Regular = EnsinoBasico
        ENSINO_BASICO = EnsinoBasico
        Profissional = 2
        Alunos = 3
        Secundario = 4
        EstagiosProfissional = 5
        SaseProfissional3 = 6
    End Enum

    ''' <summary>The licence record of the installed program, as the application keeps it.</summary>
    Public Class LicenseWeb
    End Class

End Namespace
