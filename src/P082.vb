' Builds recovery-period registration forms, one per student, merged into a single PDF in a
' background task. Print opens JEscolherDadosP082, and its confirmation calls CheckImpressao with
' the all-students and print-date-and-time choices. CheckImpressao snapshots session and
' application settings into fields, collects student IDs and starts the task. GeraMapa reads only
' those fields and exports one stream per student with rows, using a report layout chosen by the
' date-and-time option. MostrarPDFGerado then shows an error or a no-data warning, or merges the
' streams and delivers them according to _send.
Imports System.IO
Imports System.Web
Imports EnsinoBasico.Relatorios
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports InovarProfissionalDAL
Imports InovarServices.EnsinoBasico

Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALProfissional
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DALIDENT
Imports System.Data.SqlClient
Imports i9.Services.Reports
Imports i9.Services.Tools
Imports InovarMais.Core.Shared
Imports InovarServices.CrystalReportsExtensions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class P082
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True downloads the merged file; False publishes it on the bus. MostrarPDFGerado resets it to
    ''' True.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub New(ByVal nomeMenu As String)

        Me.NomeOriginalBotao = "P082"
        Me.ButtonToolTip = "Boletim de inscrição"
        Dim ServicoEs As New EscolaService
        Me.ButtonText = ServicoEs.DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub
    ''' <summary>
    ''' Only sets the delivery mode, because the file is produced later by the asynchronous task.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so this report asks the caller for none of that
    ''' data.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim resultado As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _needed As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                resultado(_needed) = False
            Next
            Return resultado
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EnsinoProfissional}
        End Get
    End Property

    ''' <summary>
    ''' Holds the merged PDF from the last successful run, or Nothing before one.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    '-------------------------------------------------------------------
    Private Sub Print()
        Dim JEscolherDadosP082 As New JEscolherDadosP082
        ' CheckImpressao runs only when the dialog confirms.
        JEscolherDadosP082.PodeImprimir = AddressOf CheckImpressao
        JEscolherDadosP082.ShowDialog()
    End Sub
    '------------------------------------------------------------------
    Private Sub CheckImpressao(ByVal TodosAlunos As Boolean, ByVal ImpDataHora As Boolean)
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Snapshots the values GeraMapa needs, so the background task does not read the session or
        ' application helpers.
        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = app.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sessao.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoInteiro = sessao.AnoLectivoProfissional.AnoLectivoInteiro
        _LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios
        _IDDaEscola = app.Escola.ID
        _ConfigOrdemNAturalModulos = app.Config_profissional.ConfigOrdemNAturalModulos
        _AnoCurricular123 = app.Config_profissional.AnoCurricular123
        _ImpDataHora = ImpDataHora

        ' Clearing both lists drops IDs and streams from an earlier run; without it, earlier
        ' students would be printed again.
        _LIdAlunos.Clear()
        _ListaPDF.Clear()


        ' The active period; its PK drives the student list and each query, and its name is
        ' printed on every form.
        _Epoca = sEpRecup.DaEpocaRecuperacaoActiva(_IDDaEscola, _AnoLectivoInteiro)

        ' All students comes from the period's exam-student list, with IDs added as listed and not
        ' deduplicated, so a student listed twice gets two forms.
        If TodosAlunos Then
            For Each aluno As DTOAlunosProvaRecuperacao In sEpRecup.DaListaAlunosProvaRecuperacaoWeb(_Epoca.PK_EpocaRecuperacao)
                _LIdAlunos.Add(aluno.FK_Aluno)
            Next
        Else
            ' Zero means no student was selected, and the method stops before starting any task.
            If sessao.Report.FK_Aluno = 0 Then
                MyMsg.W("Não indicou o(a) Aluno(a) que pretende imprimir.", "Impressões")
                Exit Sub
            Else
                _LIdAlunos.Add(sessao.Report.FK_Aluno)
            End If
        End If

        ' GeraMapa runs as the task and MostrarPDFGerado runs after it, once GeraMapa marks the
        ' task finished.
        StartAsyncTask(
            AddressOf GeraMapa,
            AddressOf Me.MostrarPDFGerado, 300, "", Nothing)
    End Sub

    ''' <summary>
    ''' These services and snapshot fields are shared between CheckImpressao, GeraMapa and
    ''' MostrarPDFGerado for the life of the button.
    ''' </summary>
    Private sEpRecup As New ProvasRecuperacaoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoAluno As New InovarProfissionalDAL.DAL.AlunoService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private _AnoLectivoInteiro As Integer = 0
    Private _IDDaEscola As Integer = 0
    Private _ConfigOrdemNAturalModulos As Boolean = True
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    ''' <summary>
    ''' Student IDs to print, in the order they are added.
    ''' </summary>
    Private _LIdAlunos As New List(Of Integer)
    ''' <summary>
    ''' Selects between the two report layouts and is also passed to the data query.
    ''' </summary>
    Private _ImpDataHora As Boolean = False
    Private _Epoca As DTOEpocasRecuperacao = Nothing
    Private _ListaPDF As New List(Of Stream)
    Private _AnoCurricular123 As Boolean = False
    ''' <summary>
    ''' Empty means success; it is set by the catch in GeraMapa and checked first by
    ''' MostrarPDFGerado.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    '------------------------------------------------------------------------------
    Private Sub GeraMapa()
        ' Cleared so an error from an earlier run does not block this one.
        _ErroBarraProgresso = ""
        Try

            For K As Integer = 0 To _LIdAlunos.Count - 1

                Dim DT As New DataTable
                Dim PDFAux As Stream = Nothing

                Dim idAluno As Integer = _LIdAlunos(K)
                Dim nomealuno As String = ""

                ' Builds the student label as process number, a dash, then name, so number 1045
                ' and name "X" give "1045 - X".
                Dim _id As New IdentAluno(idAluno)
                nomealuno = _id.NumeroProcesso & " - " & _id.Nome

                ' The course name is found through the student's class for the snapshotted school
                ' year.
                Dim idTurma As Integer = Me.ServicoAluno.DaIDTurmaAluno(idAluno, _AnoLectivoInteiro)
                Dim nomeCurso As String = Me.ServicoCurso.DaNomeCursoPelaTurma(idTurma)

                ' Query for the form's rows; the module-order, date-and-time and curricular-year
                ' options all go to it.
                DT = Me.ServicoImpressoes.ImprimirMapa082(_Epoca.PK_EpocaRecuperacao, idAluno, _ConfigOrdemNAturalModulos, _ImpDataHora, _AnoCurricular123)

                ' A student with no rows adds no stream and so gets no pages in the merged PDF.
                If DT.Rows.Count <> 0 Then
                    Dim myReport As ReportDocument = Nothing

                    ' ImpDataHora picks the P082a layout, and otherwise P082. Both are held as
                    ' ReportDocument so one block of filling code serves both, which means both
                    ' must expose the same formula fields and subreports.
                    If _ImpDataHora Then
                        myReport = New P082a_BoletimInscricao_EpocaRecuperacao
                    Else
                        myReport = New P082_BoletimInscricao_EpocaRecuperacao
                    End If

                    ' Using takes over the already-created report and disposes it after export.
                    Using objReport As ReportDocument = myReport

                        objReport.Database.Tables(0).SetDataSource(DT)

                        objReport.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                        objReport.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                        ' String formula values are wrapped in single quotes; names and free text
                        ' pass through FazTexto first.
                        objReport.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & FazTexto(_EscolaNomeEscolaImpressao) & "'"
                        objReport.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
                        objReport.DataDefinition.FormulaFields.Item("NumEpocaRecuperacao").Text = "'" & _Epoca.Nome_Epoca & "'"
                        objReport.DataDefinition.FormulaFields.Item("NomeAluno").Text = "'" & FazTexto(nomealuno) & "'"
                        objReport.DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(nomeCurso) & "'"
                        ' RelatorioExcel is set to an unquoted False, and this path only exports
                        ' PDF.
                        objReport.DataDefinition.FormulaFields.Item("RelatorioExcel").Text = "" & False & "" ' excel

                        objReport.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P082'"
                        objReport.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & FazTexto(_LicenciadoNosRelatorios) & "'"
                        objReport.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
                        ' The Boolean is written without quotes so Crystal reads it as a boolean
                        ' literal.
                        objReport.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

                        ' The stream is kept in _ListaPDF after the report is disposed at End
                        ' Using.
                        PDFAux = objReport.ExportToStream(ExportFormatType.PortableDocFormat)

                        If PDFAux IsNot Nothing Then
                            _ListaPDF.Add(PDFAux)
                        End If
                    End Using
                End If

            Next
        Catch ex As Exception
            ' Any exception stops the loop. Collected streams stay in the list, but only this
            ' message is shown while it is set.
            _ErroBarraProgresso = ex.Message.ToString() & vbCrLf & vbCrLf & ex.StackTrace.ToString()
        Finally
            ' Finally marks the task finished even on failure, so MostrarPDFGerado still runs.
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub
    Private Sub MostrarPDFGerado()
        ' An error takes precedence over the no-data warning and over delivery.
        If Not Trim(_ErroBarraProgresso) = "" Then
            MyMsg.W(_ErroBarraProgresso, "")
        Else
            If _ListaPDF.Count = 0 Then
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Else
                ' Joins all collected streams, in student order, into one PDF byte array.
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
                If _send Then Me.SendFile(_pdf, "Boletim_Inscricao_EpocaRecuperacao.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Boletim_Inscricao_EpocaRecuperacao", ".pdf", DownloadContentType.Pdf))
            End If
        End If
        ' Restores download mode after every run, whatever its outcome.
        _send = True
    End Sub
End Class
