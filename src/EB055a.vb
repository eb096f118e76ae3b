' Builds a PDF of individual support-lesson summaries for every teacher of the current school and
' school year, within a date range the user picks. A click opens a start/end date picker, and the
' chosen dates go into the shared Dados object. An asynchronous task then walks each teacher's
' support subjects, adding one report for each teacher-subject pair that has summaries. When that
' finishes, PrintIt publishes the accumulated pages and keeps the bytes for the IAmReportButton
' consumer.
Imports System.Globalization
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports i9
Imports Relatorios.Alunos
Imports Telerik.Reporting

Public Class EB055a
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' Passed to PublishWithFileName when publishing. Only Print(send) changes it, and the value
    ''' stays in place for later clicks.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until PrintIt finishes its first publish, and is replaced on every run.
    ''' </summary>
    Private _pdf() As Byte
    ''' <summary>
    ''' Created once in the constructor. School and year are read from the application and session
    ''' at that moment, while the dates are overwritten on each run.
    ''' </summary>
    Private _dados As Dados


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' The flag is stored before starting the shared flow, so PrintIt reads it when the task
    ''' completes.
    ''' </summary>
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB055a")
        ButtonToolTip = "Sumários de Aulas de Apoio (Todos os professores)"
        _dados = New Dados()
        _dados.EscolaId = ApplicationHelper.GetFromApplication().Escola.ID()
        _dados.AnoLetivo = SessionHelper.GetFromSession().AnoLectivo.Inteiro()
        _dados.AnoLetivoTexto = SessionHelper.GetFromSession().AnoLectivo.Texto()

        ' A button click goes to the private Print, which opens the date picker instead of
        ' printing directly.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so no teaching level is declared for this report.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A new dictionary is built on every get, with every ReportDataNeeded value mapped to
            ' False.
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(val) = False
            Next
            Return ret
        End Get
    End Property

    Private Overloads Sub Print()
        PrePrint.Open(AddressOf DatasEscolhidas, PrePrint.Opcao.DataInicio_DataTermo)
    End Sub

    Private Sub DatasEscolhidas(prePrint As PrePrintDTO)

        Dim ses = SessionHelper.GetFromSession()

        ' Only the dates change between runs, and school and year stay as they were at
        ' construction.
        _dados.DataInicio = prePrint.DataInicio
        _dados.DataTermo = prePrint.DataTermo

        Dim ast As ASyncTask = New ASyncTask(300, String.Empty, CType(Nothing, CultureInfo))
        ' JoinPages receives _dados as its parameter. PrintIt runs as the completion step, so
        ' publishing happens only after all pages have been added.
        ast.Run(AddressOf JoinPages, _dados, AddressOf PrintIt)
    End Sub

    ''' <summary>
    ''' The loop is teachers by support subjects: for each teacher, every support subject of that
    ''' school year produces one ImprimeMapa055 call.
    ''' </summary>
    Private Sub JoinPages(param As Object)
        Dim dadosImpressao As Dados = param
        Dim professorService As New InovarServices.EnsinoBasico.ProfessorService()
        Dim professores As List(Of DTOProfessores) = professorService.DaListaProfessores(dadosImpressao.EscolaId, True)
        Dim anoLetivo As Integer = dadosImpressao.AnoLetivo

        For Each item As DTOProfessores In professores

            Dim professorServiceNovoLayout As New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout()
            Dim listaDTO As List(Of DTODisciplinaAnoApoioIndividual) = professorServiceNovoLayout.DaListaDisciplinasAulasApoioIndividuaisProfessor(item.PK_Professor, anoLetivo)

            For Each dto As DTODisciplinaAnoApoioIndividual In listaDTO
                ImprimeMapa055(item.PK_Professor, dto.idDisciplina, dto.grupo, dto.disciplina, dadosImpressao.DataInicio, dadosImpressao.DataTermo, dadosImpressao.AnoLetivoTexto)
            Next
        Next

    End Sub

    Private Sub PrintIt()
        Dim tipoExportacao As DownloadContentType
        tipoExportacao = DownloadContentType.PDF

        _pdf = PublishWithFileName(_send, tipoExportacao, ".pdf", Me.NomeReduzidoRelatorio, False)
        Me.Cursor = Cursors.Default()
    End Sub

    ''' <summary>
    ''' Fetches the summary rows for one teacher, subject and group in the date range, and maps each
    ''' row to a DTO_EB055. It sorts them and adds the finished report as a PDF page to the button's
    ''' pending output.
    ''' </summary>
    Private Sub ImprimeMapa055(IDProfessor As Integer, IDDisc As Integer, Grupo As String, NomeDisciplina As String, DataDe As Date, DataAte As Date, AnoLetivoTexto As String)
        Dim lDTO As List(Of DTO_EB055) = New List(Of DTO_EB055)
        Dim cConstrutorEB055 As Relatorios.Alunos.EB055.Construtor = New Relatorios.Alunos.EB055.Construtor()

        Dim ImpressoesService As InovarServices.EnsinoBasico.ImpressoesServiceNovoLayout = New InovarServices.EnsinoBasico.ImpressoesServiceNovoLayout()
        Using dt As DataTable = ImpressoesService.ImprimirMapa055(IDProfessor, IDDisc, Grupo, NomeDisciplina, DataDe, DataAte, False)
            For Each dtr As DataRow In dt.Rows
                lDTO.Add(New DTO_EB055(dtr))
            Next
        End Using

        ' With no rows the cursor is reset and no page is added, so pairs without summaries leave
        ' no trace in the PDF.
        If lDTO.Count = 0 Then
            Me.Cursor = Cursors.Default()
            Exit Sub
        End If

        cConstrutorEB055.AnoLetivo = AnoLetivoTexto
        cConstrutorEB055.IDRelatorio = NomeReduzidoRelatorio
        Dim r As Relatorios.Alunos.EB055 = New Relatorios.Alunos.EB055(cConstrutorEB055)
        ' Rows are sorted by day, then by summary number, e.g. (10/3, #6), (11/3, #1), (10/3, #5)
        ' becomes (10/3, #5), (10/3, #6), (11/3, #1).
        For Each dto In lDTO.OrderBy(Function(x) x.Dia).ThenBy(Function(x) x.NumSumario)
            ' The group is appended in parentheses unless the subject name already contains "(".
            ' For example, "Português" with group "2" becomes "Português (2)".
            r.AddSource(New Relatorios.Alunos.EB055.Formula() With {
                .Data = dto.Dia.To_ddmmyyyy_ZeroPadded(),
                .Docente = dto.Docente,
                .NumSumario = dto.NumSumario,
                .Tempo = dto.Tempo,
                .TextoSumario = dto.TextoSumario,
                .Disciplina = If(dto.Disciplina.Contains("("), dto.Disciplina, $"{dto.Disciplina} ({Grupo})"),
                .FaltasAlunos = dto.FaltasAlunos
            })
        Next
        r.SetToReport()
        ' The report is queued here, and the queued pages are published together later in PrintIt.
        AddPage(r, DownloadContentType.PDF, False)
    End Sub

    ''' <summary>
    ''' Carries the run parameters into the background task as a single object.
    ''' </summary>
    Private Class Dados
        Public Property DataInicio As Date
        Public Property DataTermo As Date
        Public Property EscolaId As Integer
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
    End Class

    Private Class DTO_EB055
        ''' <summary>
        ''' Columns are read by name, so a missing column or a DBNull value makes the casts throw.
        ''' </summary>
        Public Sub New(dtr As DataRow)
            _Disciplina = CType(dtr("Disciplina"), String)
            _Dia = CType(CType(dtr("Data"), Date).To_yyyymmdd_ZeroPadded(), Date)
            _Docente = CType(dtr("Docente"), String)
            _NumSumario = CType(dtr("NumSumario"), Integer)
            _Tempo = CType(dtr("Tempo"), String)
            _TextoSumario = CType(dtr("TextoSumario"), String)
            _FaltasAlunos = CType(dtr("FaltasAlunos"), String)
        End Sub

        Public ReadOnly Property Disciplina() As String
        Public ReadOnly Property Dia() As Date
        Public ReadOnly Property Docente() As String
        Public ReadOnly Property NumSumario() As Integer
        Public ReadOnly Property Tempo() As String
        Public ReadOnly Property TextoSumario() As String
        Public ReadOnly Property FaltasAlunos() As String
    End Class

End Class
