Namespace InovarMais.Core.Shared

    ''' <summary>
    ''' What kind of file a finished report is, as handed to the host for download.
    ''' </summary>
    Public Enum DownloadContentType
        ' PDF is 4 and xlsx 0: the values the program gives these file types.
        PDF = 4
        Word = 1
        Doc = Word
        WordForWindows = Word
        MSWord = Word
        Excel = 2
        xls = Excel
        Excel5 = Excel
        ExcelBinary = Excel
        Zip = 3
        xlsx = 0
        ExcelOPENXML = xlsx
        Docx = 5
        WordOPENXML = Docx
        Csv = 6
        Octectstream = 7
        GenericContent = Octectstream
        Attachment = 8
        PdfDoc = PDF
        PDFFromHtml = PDF
        AdobePdf = PDF
        Pdf_Normal = PDF
        PDF_FILE = PDF
        _pdf = PDF
        PortableDocFormat = PDF
        PortableDocumentFormat = PDF
        PdfFile = PDF
        ITextPdf = PDF
        TypePDF = PDF
        PdfReport = PDF
        PDF_DOC = PDF
        Highpdf = PDF
        ContentTypePdf = PDF
        ContentAdobeReaderPDF = PDF
        ExternalRedirect = PDF
        WordInFrame = Word
        WordDocument = Word
        MicrosoftWord = Word
        WordWithHeaders = Word
        WordFile = Word
        MsWordformat = Word
        _doc = Word
        OWrd = Word
        ContentMicrosoftWord = Word
        ContentOpenOfficeWord = Word
        WordDOCX = Docx
        TypeWord2007 = Docx
        ContentTypeOfficeDocument = Docx
        Excel_xls = Excel
        ExcelIO = Excel
        TypeExcel = Excel
        ExcelXLSX = xlsx
        OOXMLSpreadsheet = xlsx
        App_Zip = Zip
        _zip = Zip
        Binary = Octectstream
        application = Octectstream
        UnKnown = Octectstream
        [Default] = Octectstream
        ''' <summary>A file the host opens at once instead of offering it for download.</summary>
        OpenDirect = 9
    End Enum

    ''' <summary>The applications (school systems) a record or a setting belongs to.</summary>
    Public Enum AppItem
        ' The numbers the callers compare with: 1 is the professional courses (EB229, EB230,
        ' DatasAnoLetivoTurmasHelper), 2 the regular school (EB224).
        EnsinoBasico = 2
        Regular = EnsinoBasico
        ENSINO_BASICO = EnsinoBasico
        Basico = EnsinoBasico
        EB2_3 = EnsinoBasico
        INOVAR__Mais = EnsinoBasico
        Galmelio = EnsinoBasico
        Profissional = 1
        InovarProfissional = Profissional
        EnsinoProfissional = Profissional
        ProfissionalAppItem = Profissional
        Prof = Profissional
        DoProfissional = Profissional
        ProfissionalGeral = Profissional
        ProfissionalSec = Profissional
        InovarSisoPlus = Profissional
        Alunos = 3
        LandaRia = Alunos
        Secundario = 4
        EnsinoSecundario = Secundario
        EstagiosProfissional = 5
        SaseProfissional3 = 6
        Profissional_DC = 8
        Turma = 10
        Pauta = 11
        Pedagogico = 12
        Matriculas = 13
        Auto = 14
        WSPAA = 15
        App = 16
        OfertaFormativa = 17
        IdentificacaoService_EscolaService = 18
        GrupoOutros = 19
        GrupoDocenciaRegular = 20
        EntidadesEscolares_ControloAcessoAlunos = 21
        EB135d = 22
        DL54Secundario = 23
        DL54Basico = 24
        DevolucoesTrabalhos = 25
        Cargos_Atividades = 26
        CC_Assiduidade = 27
    End Enum

    ''' <summary>The licence record of the installed program, as the application keeps it.</summary>
    Public Class LicenseWeb
    End Class

End Namespace
