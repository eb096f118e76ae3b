' Builds the training-plan report for the class in the session's report selection, as PDF or
' Excel. A click or the external Print(send) call opens the PrePrint dialog, and its callback
' Imprime picks one of two layouts: per discipline (Generate) or, when module loads are requested,
' per module (GenerateA). Both layouts read the class's course and its disciplines' hour loads,
' label the school years of the course span and fill report rows. They then store the published
' bytes in PDF. The _send flag set by Print(send) is passed on to publishing.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Common.Resources
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports System.Linq
Imports InovarServices.EnsinoBasico.Vocacional
Imports InovarServices.DALDTOs
Imports Relatorios.Alunos


Public Class EB172
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Variaveis de configuração"
    ''' <summary>
    ''' Passed to PublishWithFileName; it stays True until Print(send) sets it, and the value then
    ''' persists for later runs.
    ''' </summary>
    Private _send As Boolean = True
#End Region

#Region "Variaveis de resultado"
    ''' <summary>
    ''' Holds the bytes returned by the last publish in Generate or GenerateA; Nothing until a
    ''' report has been produced.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
#End Region

#Region "Imprimir/Constructors"
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB172")
        ButtonToolTip = "Plano de Formação (Disciplinas)"
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "Metados de conexao com o buttonprint"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Ciclo2, NivelEnsino.Ciclo3, NivelEnsino.Secundario, NivelEnsino.Outro}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Marks every ReportDataNeeded value False, so this report asks for no extra data;
            ' keys come from the enum, so new values are covered too.
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each reportitem As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(reportitem) = False
            Next
            Return ret
        End Get
    End Property

#End Region

#Region "Print"

    Private Sub Print()
        ' Imprime runs only from the dialog's callback, which carries the module-load choice and
        ' the PDF/Excel format.
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.CargaModulosDisciplinas, PrePrint.Opcao.PDF_Excel)
    End Sub


    Private Sub Imprime(data As PrePrintDTO)
        ' Any format other than Excel5 yields PDF.
        Dim excel As Boolean = data.Formato = InovarMais.Core.Shared.DownloadContentType.Excel5
        ' CargaModulos True selects the module-level layout EB172a; otherwise the discipline-level
        ' EB172 is used.
        If data.CargaModulos = True Then
            GenerateA(excel)
        Else
            Generate(excel)
        End If

    End Sub

#End Region

#Region "Geração do report Classico"

    Private Sub Generate(Excel As Boolean)
        Dim mysession As SessionHelper = SessionHelper.GetFromSession
        Dim turmaId As Integer = mysession.Report.FK_Turma
        Dim nomeTurma As String = (New TurmaService).DaNomeTurmaComAno(turmaId)
        Dim aCurriculos As New CurriculosService()
        Dim aCurso As New CursoService()
        Dim dtoCursoTurma As DTOCursoTurma = aCurriculos.DaCursoDaTurma(turmaId)
        Dim cursoId As Integer = dtoCursoTurma.PK_Curso
        Dim listDisciplinas As List(Of DTODisciplinaComCargaHoraria) = aCurso.ListarDisciplinasECarga(cursoId)
        Dim listaAnoLectivo As String() = {"", "", ""}
        Dim position As Integer = 0
        Dim anoLectivo As String
        ' One label per school year of the course span, with the next year cut to its last two
        ' digits by Substring(2, 2); e.g. start 2012 and end 2013 give {"2012/13", "2013/14", ""}
        ' and position 2.
        For year As Integer = dtoCursoTurma.AnoLectivoInicio To dtoCursoTurma.AnoLectivoTermo
            listaAnoLectivo(position) = year.ToString() + "/" + (year + 1).ToString.Substring(2, 2)
            position += 1
        Next

        ' Label of the course's first school year, built the same way, used as the report's main
        ' year.
        anoLectivo = dtoCursoTurma.AnoLectivoInicio & "/" & (dtoCursoTurma.AnoLectivoInicio + 1).ToString.Substring(2, 2)
        ' Number of year labels filled in, held as text for the report constructor, e.g. "2".
        Dim AnosLectivos As String = position


        ' Only the first two year labels reach the report, both in the header and in each row.
        Dim report As Relatorios.Alunos.EB172.Relatorio = New Relatorios.Alunos.EB172.Relatorio("EB172", nomeTurma, dtoCursoTurma.Nome, anoLectivo, listaAnoLectivo(0), listaAnoLectivo(1), AnosLectivos)

        For Each disciplina As DTODisciplinaComCargaHoraria In listDisciplinas
            ' Ano10 and Ano11 carry the first- and second-year hours, and TotalHoras the
            ' discipline total from CargaHorariaTotal.
            Dim formula As New Relatorios.Alunos.EB172.Formula With {.Ano1 = listaAnoLectivo(0), .Ano2 = listaAnoLectivo(1), .Ano10 = CStr(disciplina.CargaHoraria1Ano), .Ano11 = CStr(disciplina.CargaHoraria2Ano), .TotalHoras = CStr(disciplina.CargaHorariaTotal()), .Disciplina = disciplina.NomeDisciplina}
            report.AddSource(formula)
        Next
        ' Called after all rows are added and before publishing.
        report.SetToReport()
        ' Same report either way; only content type and extension differ, and the file name is
        ' NomeReduzidoRelatorio.
        If Excel Then
            _PDF = Me.PublishWithFileName(report, _send, InovarMais.Core.Shared.DownloadContentType.Excel5, ".xls", NomeReduzidoRelatorio)
        Else
            _PDF = Me.PublishWithFileName(report, _send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)
        End If
    End Sub

    ''' <summary>
    ''' Same header data as Generate, but one row per module of each discipline's curriculum matrix.
    ''' </summary>
    Private Sub GenerateA(Excel As Boolean)
        Dim mysession As SessionHelper = SessionHelper.GetFromSession
        Dim turmaId As Integer = mysession.Report.FK_Turma
        Dim nomeTurma As String = (New TurmaService).DaNomeTurmaComAno(turmaId)
        Dim aCurriculos As New CurriculosService()
        Dim aCurso As New CursoService()
        Dim dtoCursoTurma As DTOCursoTurma = aCurriculos.DaCursoDaTurma(turmaId)
        Dim cursoId As Integer = dtoCursoTurma.PK_Curso
        Dim listDisciplinas As List(Of DTODisciplinaComCargaHoraria) = aCurso.ListarDisciplinasECarga(cursoId)
        Dim listaAnoLectivo As String() = {"", "", ""}
        Dim position As Integer = 0
        Dim anoLectivo As String
        For year As Integer = dtoCursoTurma.AnoLectivoInicio To dtoCursoTurma.AnoLectivoTermo
            listaAnoLectivo(position) = year.ToString() + "/" + (year + 1).ToString.Substring(2, 2)
            position += 1
        Next

        anoLectivo = dtoCursoTurma.AnoLectivoInicio & "/" & (dtoCursoTurma.AnoLectivoInicio + 1).ToString.Substring(2, 2)
        Dim AnosLectivos As String = position


        Dim report As Relatorios.Alunos.EB172a.Relatorio = New Relatorios.Alunos.EB172a.Relatorio("EB172a", nomeTurma, dtoCursoTurma.Nome, anoLectivo, listaAnoLectivo(0), listaAnoLectivo(1), AnosLectivos)

        For Each disciplina As DTODisciplinaComCargaHoraria In listDisciplinas
            ' Modules come from the discipline's PK_MatrizCurricular, so disciplines without
            ' matrix modules add no rows.
            For Each modulo In aCurso.ListarModulosDaMatriz(disciplina.PK_MatrizCurricular)
                Dim c1A As Double = 0
                Dim c2A As Double = 0
                Dim c3A As Double = 0
                Dim distribuicao As List(Of DTODistribuicaoModulo) = modulo.Distribuicao
                ' Hours per year come from the first three Distribuicao entries by position;
                ' missing entries count as 0 and entries beyond the third are not read.
                If distribuicao.Count > 0 Then
                    c1A = distribuicao(0).CargaHoraria
                End If
                If distribuicao.Count > 1 Then
                    c2A = distribuicao(1).CargaHoraria
                End If
                If distribuicao.Count > 2 Then
                    c3A = distribuicao(2).CargaHoraria
                End If
                ' Modules with no hours in the three entries are left out; e.g. an empty
                ' distribution or {0} adds no row.
                If c1A + c2A + c3A <> 0 Then

                    ' Third-year hours appear only inside TotalHoras; e.g. {30, 20, 10} gives
                    ' Ano10 "30", Ano11 "20" and TotalHoras "60".
                    Dim formula As New Relatorios.Alunos.EB172a.Formula With {.Ano1 = listaAnoLectivo(0), .Ano2 = listaAnoLectivo(1), .Ano10 = CStr(c1A), .Ano11 = CStr(c2A), .Codigo = modulo.Cod, .Descricao = modulo.Descricao, .TotalHoras = CStr({c1A, c2A, c3A}.Sum), .Disciplina = disciplina.NomeDisciplina}
                    report.AddSource(formula)
                End If
            Next

        Next
        report.SetToReport()
        If Excel Then
            _PDF = Me.PublishWithFileName(report, _send, InovarMais.Core.Shared.DownloadContentType.Excel5, ".xls", NomeReduzidoRelatorio)
        Else
            _PDF = Me.PublishWithFileName(report, _send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)
        End If
    End Sub

#End Region

End Class
