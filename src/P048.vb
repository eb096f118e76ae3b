' Produces the absence register per student and module for the students chosen in a dialog. Print
' copies header values from application and session into fields and opens the student/date dialog.
' That dialog calls PreparaImpressao, which stores the options and runs Imprime for each student
' inside a progress-bar task. Each Imprime that finds rows appends one exported stream to
' _Listapdfs. When the bar finishes, AbreRelatorio zips DOC or Excel streams, or merges PDFs into
' one file, and downloads or publishes the result. Print_EmailComunicacoes fills the same fields
' and calls Imprime directly for one student, returning that student's stream. The fields must be
' set before Imprime runs.
Imports System.IO
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarProfissionalDAL.DALDTOs
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions

Public Class P048 : Inherits ButtonReport_Profissional : Implements IAmReportButton
    ''' <summary>
    ''' True downloads the final file; False publishes it on the bus. AbreRelatorio reads it, and
    ''' Print_EmailComunicacoes forces it to False.
    ''' </summary>
    Private _send As Boolean = True
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService()
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService()
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService()

    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P048"
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService()).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Registo de Faltas por Aluno/Módulo"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Sets the delivery flag and starts the dialog flow.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' One entry per ReportDataNeeded value; only Turma is switched on below.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _needed = New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each drn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                _needed(drn) = False
            Next

            'Obter lista de alunos através da turma vinda do Menu
            _needed(ReportDataNeeded.Turma) = True
            Return _needed
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.ProfissionalSemestral}
        End Get
    End Property

    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Clears the output list and error text left by any earlier run before a new one. It then
    ''' snapshots configuration and session values into fields, because Imprime reads only these
    ''' fields.
    ''' </summary>
    Private Sub Print()
        Dim AppSession = SessionHelper.GetFromSession()
        Dim AppApplication = ApplicationHelper.GetFromApplication()
        _Listapdfs.Clear()
        _ErroBarraProgresso = ""

        'Variaveis Apresentadas No Cabecalho
        _LogotiposRelatoriosDataTable = AppApplication.Escola_Profissional.LogotiposRelatoriosDataTable
        _NomeImpressao = AppApplication.Escola_Profissional.NomeImpressao
        _SumariosPorHoraInicioFim = AppApplication.Config_profissional.SumariosPorHoraInicioFim
        _ConfigOrdemNAturalModulos = AppApplication.Config_profissional.ConfigOrdemNAturalModulos
        _AnoLectivoTexto = AppSession.AnoLectivoProfissional.AnoLectivoTexto
        _NomeAnoDoProfissional = AppSession.ReportProfissional.NomeAnoDoProfissional
        _LicenciadoNosRelatorios = AppApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = AppApplication.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = AppApplication.Config_profissional.MostraLicencaNosRelatorios

        _IDTurma = AppSession.Report.FK_Turma
        _NomeTurma = AppSession.Report.Nome_Turma

        ' Course name and start/end years are resolved once per run from the class and shared by
        ' every student's report.
        _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
        _AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(_IDTurma)

        Dim f = New JEscolherDadosP048()
        ' The dialog is loaded with the session class and enrolment.
        f.PopulateForm(_IDTurma, AppSession.Report.FK_Matricula)
        f.PodeImprimir = AddressOf PreparaImpressao
        f.ShowDialog()
    End Sub

    ''' <summary>
    ''' Logo table given to both subreports of every student's report.
    ''' </summary>
    Private _LogotiposRelatoriosDataTable As New DataTable

    'Variaveis Apresentadas No Cabecalho
    Private _SumariosPorHoraInicioFim As Boolean = False
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _NomeImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _NomeAnoDoProfissional As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False

    Private _NomeCurso As String = ""
    Private _AnoInicioFim As String = ""

    Private _IDTurma As Integer = 0
    Private _NomeTurma As String = ""
    ''' <summary>
    ''' When True, Imprime uses the date-bounded V2 query and adds the InicioFim header formula.
    ''' </summary>
    Private _EntreDatas As Boolean = False
    Private _DataInicio As Date = Nothing
    Private _DataFim As Date = Nothing
    ''' <summary>
    ''' Export format. DOC and Excel streams end up zipped; any other value is exported and merged
    ''' as PDF.
    ''' </summary>
    Private _Tipo As DownloadContentType = DownloadContentType.PDF

    ''' <summary>
    ''' Non-empty text makes AbreRelatorio show it and produce no file.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' One stream per student whose query returned rows, in dialog order; the streams are in the
    ''' _Tipo format, not only PDF.
    ''' </summary>
    Private _Listapdfs As List(Of Stream) = New List(Of Stream)
    Private PBar As TaskBarEx.FrmProgressBar

    ''' <summary>
    ''' Stores the dialog choices in fields for Imprime, then processes the students inside the
    ''' progress-bar task.
    ''' </summary>
    Private Sub PreparaImpressao(ByVal Tipo As DownloadContentType, EntreDatas As Boolean, DataInicio As Date, DataFim As Date, LAlunos As List(Of DTOListaAlunosDirectorTurma))
        _EntreDatas = EntreDatas
        _DataInicio = DataInicio
        _DataFim = DataFim
        _Tipo = Tipo

        _ErroBarraProgresso = ""
        Dim identificadorteste = ApplicationHelper.GetFromApplication().Config_profissional.LogUtilizadorIP

        ' The progress form name is built from the configured LogUtilizadorIP value.
        PBar = New TaskBarEx.FrmProgressBar("P048_" & identificadorteste, True)

        ' One step per student plus a final step. For example, 3 students give a range of 1 to 4:
        ' students report 1, 2 and 3, and "Finalizado" reports 4.
        Dim TotalAFazer = LAlunos.Count + 1

        PBar.SetTitle("P048")
        PBar.SetMinMaxProgressBar(1, TotalAFazer)

        ' AbreRelatorio is registered as the completion callback before the task starts, so it
        ' runs after the loop ends.
        PBar.Terminou(AddressOf AbreRelatorio)

        Dim acaoAtualizacao = 1

        Try
            PBar.RunTask(
                Sub()
                    ' acaoAtualizacao is captured by the lambda and advanced after each student,
                    ' giving labels such as "Name (2 de 4)".
                    For Each a As DTOListaAlunosDirectorTurma In LAlunos
                        PBar.ReportProgress(acaoAtualizacao, Nothing, a.NomeAluno & " (" & acaoAtualizacao & " de " & TotalAFazer & ")")

                        Imprime(a.FK_Aluno, a.IDMatricula)
                        acaoAtualizacao += 1
                    Next
                    PBar.ReportProgress(TotalAFazer, Nothing, "Finalizado")

                End Sub)
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Closes the progress form first, then either shows the stored error or assembles the
    ''' collected streams.
    ''' </summary>
    Private Sub AbreRelatorio()
        If PBar IsNot Nothing Then
            PBar.CloseAndDispose()
        End If
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor

        ' An empty list means no student returned rows, so only a warning is shown.
        If _Listapdfs.Count <> 0 Then
            If _Tipo = DownloadContentType.DOC Then
                If _send Then
                    ' Word streams are compressed into one zip with .doc entries and sent with the
                    ' default content type.
                    SendFile(Zip.CompressStreamsToByteArray(_Listapdfs, ".doc"), "Relacao_Faltas_Aluno.zip", DownloadContentType.Default)
                Else
                    Bus.Publish(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, Zip.CompressStreamsToByteArray(_Listapdfs, ".doc"), "Relacao_Faltas_Aluno.zip", ".zip", DownloadContentType.Default))
                End If
            ElseIf _Tipo = DownloadContentType.Excel Then
                If _send Then
                    SendFile(Zip.CompressStreamsToByteArray(_Listapdfs, ".xls"), "Relacao_Faltas_Aluno.zip", DownloadContentType.Default)
                Else
                    Bus.Publish(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, Zip.CompressStreamsToByteArray(_Listapdfs, ".xls"), "Relacao_Faltas_Aluno.zip", ".zip", DownloadContentType.Default))
                End If
            Else
                ' Any other type is treated as PDF, and all streams are merged into a single
                ' document.
                If _send Then
                    SendFile(Utils.JuntarVariosPDFsNumSo(Me, _Listapdfs, False), "Relacao_Faltas_Aluno.pdf", DownloadContentType.PDF)
                Else
                    Bus.Publish(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, _Listapdfs, False), "Relacao_Faltas_Aluno.pdf", ".pdf", DownloadContentType.PDF))
                End If
            End If
        Else
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Single-student entry point returning a stream instead of sending a file. It writes the ids
    ''' into the session Report, which changes state other code reads, and fills the same header
    ''' fields as Print. It then calls Imprime synchronously. The format follows the current _Tipo,
    ''' which is PDF unless an earlier run changed it. It returns Nothing when the student has no
    ''' rows.
    ''' </summary>
    Public Function Print_EmailComunicacoes(IDTurma As Integer, NomeTurma As String, IDMatricula As Integer, IDAluno As Integer, EntreDatas As Boolean, DataDe As Date, DataAte As Date) As Stream
        _send = False
        _EntreDatas = EntreDatas
        ' Only the date part is kept, so times passed in do not affect the range.
        _DataInicio = DataDe.Date
        _DataFim = DataAte.Date

        _Listapdfs.Clear()

        With SessionHelper.GetFromSession().Report
            .FK_Turma = IDTurma
            .Nome_Turma = NomeTurma
            .FK_Matricula = IDMatricula
            .FK_Aluno = IDAluno
        End With

        Dim AppSession = SessionHelper.GetFromSession()
        Dim AppApplication = ApplicationHelper.GetFromApplication()
        'Variaveis Apresentadas No Cabecalho
        _LogotiposRelatoriosDataTable = AppApplication.Escola_Profissional.LogotiposRelatoriosDataTable
        _NomeImpressao = AppApplication.Escola_Profissional.NomeImpressao
        _SumariosPorHoraInicioFim = AppApplication.Config_profissional.SumariosPorHoraInicioFim
        _ConfigOrdemNAturalModulos = AppApplication.Config_profissional.ConfigOrdemNAturalModulos
        _AnoLectivoTexto = AppSession.AnoLectivoProfissional.AnoLectivoTexto
        _NomeAnoDoProfissional = AppSession.ReportProfissional.NomeAnoDoProfissional
        _LicenciadoNosRelatorios = AppApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = AppApplication.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = AppApplication.Config_profissional.MostraLicencaNosRelatorios

        _IDTurma = IDTurma
        _NomeTurma = NomeTurma
        _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
        _AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(_IDTurma)

        Imprime(IDAluno, IDMatricula)

        If _Listapdfs.Count > 0 Then
            Return _Listapdfs(0)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Appends at most one stream to _Listapdfs. When the query returns no rows it adds nothing,
    ''' which the callers see as no output for that student.
    ''' </summary>
    Private Sub Imprime(IDAluno As Integer, IDMatricula As Integer)
        Dim dtImpressao = New DataTable()
        If _EntreDatas Then
            Dim ServicoImpressoesNew = New InovarProfissionalDAL.DAL.ImpressoesServiceNew()
            dtImpressao = ServicoImpressoesNew.ImprimirRegistoFaltasAluno_V2(IDMatricula, IDAluno, _IDTurma, _ConfigOrdemNAturalModulos, _SumariosPorHoraInicioFim, _DataInicio.Date, _DataFim.Date)
        Else
            dtImpressao = ServicoImpressoes.ImprimirRegistoFaltasAluno(IDMatricula, IDAluno, _IDTurma, _ConfigOrdemNAturalModulos, _SumariosPorHoraInicioFim)
        End If
        If dtImpressao.Rows.Count = 0 Then Return

        Dim Report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        ' The same flag that shaped the query picks the layout: False uses
        ' P048_Relacao_Faltas_Por_Aluno, True uses P048_RelacaoFaltasPorAlunoSemTempo.
        If _SumariosPorHoraInicioFim = False Then
            Report = New P048_Relacao_Faltas_Por_Aluno
        Else
            Report = New P048_RelacaoFaltasPorAlunoSemTempo
        End If
        ' Using disposes the report after export; only the exported stream is kept in the list.
        Using Report
            Report.Database.Tables(0).SetDataSource(dtImpressao)
            Report.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            Report.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            Report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_NomeImpressao) & "'"
            Report.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(_NomeCurso) & "'"
            Report.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & _AnoInicioFim & "'"
            Report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
            ' The year name and class name are joined with a space into one header value.
            Report.DataDefinition.FormulaFields("NomeTurma").Text = "'" & _NomeAnoDoProfissional & " " & UtilsProfissional.FazTexto(_NomeTurma) & "'"
            ' The total is read from the first row only; the empty check above guarantees that row
            ' exists.
            Report.DataDefinition.FormulaFields("TotalFaltasPorTipo").Text = "'" & CStr(dtImpressao.Rows(0)("TotalFaltas")) & "'"

            If _EntreDatas = True Then
                ' Added only for date-bounded runs, showing both dates zero-padded as day, month
                ' and year.
                Report.DataDefinition.FormulaFields("InicioFim").Text = "'De " & _DataInicio.To_ddmmyyyy_ZeroPadded() & " até " & _DataFim.To_ddmmyyyy_ZeroPadded() & "'"
            End If

            Report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P048'"
            Report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
            Report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
            Report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios

            ' The export format follows _Tipo, and the stream is appended in the same order as the
            ' students.
            If _Tipo = DownloadContentType.DOC Then
                _Listapdfs.Add(Report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows))
            ElseIf _Tipo = DownloadContentType.Excel Then
                _Listapdfs.Add(Report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.Excel))
                Exit Sub
            Else
                _Listapdfs.Add(Report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat))
            End If
        End Using
    End Sub

End Class
