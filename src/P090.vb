' Produces one merged PDF of timetable summaries not yet written between two chosen dates, either
' for the class selected in the session or for every class the user may see. Print opens a date
' dialog, and its PodeImprimir event calls ColocaDatas, which copies session and application
' settings into fields. ColocaDatas then runs ImprimeRelatorio as a progress-bar task and
' registers GeraRelatorio as its completion callback. ImprimeRelatorio builds the class list,
' renders one Crystal report stream per class that has rows into _ListaPDF, and records any
' failure text in _ErroBarraProgresso. GeraRelatorio closes the bar, reports an error or an empty
' result, or merges the streams and sends or publishes the PDF.
Imports System.Windows.Forms
Imports System.IO

Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarProfissionalDAL.DALDTOs
Imports InovarDestaques
Imports InovarServices
Imports InovarServices.GLOBAL_.Profissional
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports SubSonic
Imports i9.Services.Reports
Imports TaskBarEx

Public Class P090
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Chooses the delivery path in GeraRelatorio: True downloads the merged PDF through SendFile,
    ''' False publishes it on the bus. Print(send) sets it, and GeraRelatorio puts it back to True
    ''' after delivery or after the empty-data warning.
    ''' </summary>
    Dim _send As Boolean = True

    ''' <summary>
    ''' Last merged PDF, exposed through the PDF property. It is assigned only when at least one
    ''' class produced a stream, so a run that ends in error or with no data leaves the previous
    ''' value in place.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Interface entry point: records the delivery mode, then follows the same dialog flow as a
    ''' button click.
    ''' </summary>
    Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Marks every ReportDataNeeded value as False, so the dictionary lists this report as
            ' needing none of them.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                res(item) = False
            Next
            Return res
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the ESO__3o__CICLO level is declared for this report.
            Return {NivelEnsino.ESO__3o__CICLO}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' These service instances live as long as the button and are reused for every class in a run.
    ''' </summary>
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New CursoService
    Private ServicoHorario As New InovarProfissionalDAL.DAL.HorariosService
    Private ServicoProfessor As New InovarProfissionalDAL.DAL.ProfessorService
    ''' <summary>
    ''' Class taken from the session report context when Print runs. A value of 0 means none is
    ''' selected, which ImprimeRelatorio rejects unless all classes were requested.
    ''' </summary>
    Private _IDTurma As Integer = 0

    ''' <summary>
    ''' Holds the chosen start and end dates. It is rebuilt by each ColocaDatas call and read by
    ''' ImprimeMapa090 for every class.
    ''' </summary>
    Private _Opcoes As PrePrintDTO


    ''' <summary>
    ''' All-classes flag from the dialog; it decides which branch ImprimeRelatorio takes to build
    ''' its class list.
    ''' </summary>
    Private _TodasTurmas As Boolean = False
    Private mySession As SessionHelper = SessionHelper.GetFromSession()
    Private app As ApplicationHelper = ApplicationHelper.GetFromApplication()

    ''' <summary>
    ''' One PDF stream per class that had rows. ColocaDatas clears it at the start of a run, and
    ''' GeraRelatorio merges it.
    ''' </summary>
    Private _ListaPDF As New List(Of IO.Stream)
    ''' <summary>
    ''' This field and the ones below are filled by ColocaDatas before the task starts, so
    ''' ImprimeRelatorio and ImprimeMapa090 read settings from fields instead of the session and
    ''' application helpers.
    ''' </summary>
    Private _IDEscola As Integer = 0
    Private _AnoLectivoInteiro As Integer = 0
    Private _SumariosPorHoraInicioFim As Boolean = Nothing
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _NomeImpressao As String = ""
    Private _AnoCurricular123 As Boolean = Nothing
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False

    Private _IDProfessor As Integer = 0
    Private _E_Professor As Boolean = False


    ''' <summary>
    ''' Non-empty text means the task failed or found nothing to print; GeraRelatorio shows it and
    ''' stops.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    Private PBar As FrmProgressBar

    ''' <summary>
    ''' The displayed text comes from EscolaService using the menu name and the code P090, and a
    ''' click runs the parameterless Print.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        Me.NomeOriginalBotao = "P090"
        Me.ButtonToolTip = "Relação de sumários não elaborados (entre datas)"
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, NomeOriginalBotao)
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()

        ' The class is read now but used only if the dialog's all-classes option is off.
        _IDTurma = mySession.Report.FK_Turma

        ' The bounds span the school year. For AnoLectivoInteiro Y they run from "01-09-Y" to
        ' "31-08-" followed by Y+1, because + binds tighter than &, so the year is incremented
        ' before concatenation.
        Dim Form = New JEscolherDadosP090 With {
            .Data_Minima = UtilsProfissional.CDateMinha("01-09-" & mySession.AnoLectivoProfissional.AnoLectivoInteiro),
            .Data_Maxima = UtilsProfissional.CDateMinha("31-08-" & mySession.AnoLectivoProfissional.AnoLectivoInteiro + 1)
        }

        'CAMPOS QUE PRECISA
        Form.PopulateForm(Date.Now.Date, True)

        ' PASSAR CAMPOS PARA OS IMPRIMIR

        AddHandler Form.PodeImprimir, AddressOf ColocaDatas
        ' The dialog raises PodeImprimir with the chosen dates and the all-classes flag, and the
        ' handler attached above turns that into a ColocaDatas call.
        Form.ShowDialog()

    End Sub


    ''' <summary>
    ''' Starts a run: stores the dialog choices, snapshots settings, resets per-run state and
    ''' launches the background task.
    ''' </summary>
    Private Sub ColocaDatas(ByVal DataInicio As Date, ByVal DataFim As Date, ByVal TodasTurmas As Boolean)

        _Opcoes = New PrePrintDTO
        _Opcoes.DataInicio = DataInicio
        _Opcoes.DataTermo = DataFim

        _TodasTurmas = TodasTurmas

        _IDEscola = app.Escola.ID
        _AnoLectivoInteiro = mySession.AnoLectivoProfissional.AnoLectivoInteiro
        _SumariosPorHoraInicioFim = app.Config_profissional.SumariosPorHoraInicioFim
        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
        _NomeImpressao = app.Escola_Profissional.NomeImpressao
        _AnoCurricular123 = app.Config_profissional.AnoCurricular123
        _LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios
        _E_Professor = mySession.User.E_Professor()
        _IDProfessor = mySession.User.IDProfessor

        ' Per-run state is reset here, so a previous run's error text or streams cannot appear in
        ' this run's result.
        _ErroBarraProgresso = ""
        _ListaPDF.Clear()

        Dim LogUtilizadorIP = ApplicationHelper.GetFromApplication().Config_profissional.LogUtilizadorIP

        ' The progress bar is identified by "P090_" followed by the LogUtilizadorIP setting.
        Me.PBar = New FrmProgressBar("P090_" & LogUtilizadorIP, True)
        Me.PBar.SetTitle("P090")


        ' GeraRelatorio is the callback for when the task ends; it is the only place results and
        ' errors reach the user.
        Me.PBar.Terminou(AddressOf GeraRelatorio)
        Try
            ' An exception raised while starting the task is stored as text in _ErroBarraProgresso
            ' instead of propagating.
            Me.PBar.RunTask(AddressOf Me.ImprimeRelatorio)
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        End Try


    End Sub

    ''' <summary>
    ''' Runs as the progress-bar task. It builds the list of class IDs, then exports one report per
    ''' class into _ListaPDF.
    ''' </summary>
    Private Sub ImprimeRelatorio()

        Dim ArrTurmas As New List(Of Integer)
        If _TodasTurmas Then

            Dim TurmasPossiveis As DataSet = Nothing

            ' Role checks use the snapshot year, professor and school rather than reading the
            ' session again.
            Dim E_DirectorTurma As Boolean = SessionVariablesProfissional.VerificaProfessorDirectorTurma(_AnoLectivoInteiro, _IDProfessor, _IDEscola)
            Dim E_DirectorCurso As Boolean = SessionVariablesProfissional.VerificaProfessorDiretorCurso(_AnoLectivoInteiro, _IDProfessor, _IDEscola)
            Dim EP = _E_Professor

            Dim TurmasProfessor = New List(Of Integer)
            ' Select Case True runs only the first case that is true; if none is, TurmasProfessor
            ' stays empty.
            Select Case True
                Case E_DirectorCurso
                    ' E_DirectorCurso tem que ser o primeiro, porque se também é diretor de turma, só interessa que seja de curso
                    TurmasPossiveis = ServicoProfessor.DaListaTurmasDirectorCurso(_IDProfessor, _AnoLectivoInteiro, False,
                                                                                  _AnoCurricular123)
                    ' Each row's IDTurma from the first table becomes an allowed class for the
                    ' course director.
                    For Each row As DataRow In TurmasPossiveis.Tables(0).Rows
                        TurmasProfessor.Add(row("IDTurma"))
                    Next
                Case E_DirectorTurma
                    TurmasPossiveis = ServicoProfessor.DaListaTurmasDirectorTurma(_IDProfessor, _AnoLectivoInteiro,
                                                                                  _AnoCurricular123)
                    For Each row As DataRow In TurmasPossiveis.Tables(0).Rows
                        TurmasProfessor.Add(row("IDTurma"))
                    Next
                Case EP
                    TurmasPossiveis = ServicoProfessor.DaListaTurmasProfessorActivo(_IDProfessor, _AnoLectivoInteiro,
                                                                                   _AnoCurricular123)
                    For Each row As DataRow In TurmasPossiveis.Tables(0).Rows
                        TurmasProfessor.Add(row("IDTurma"))
                    Next
            End Select

            ' Each class returned as available for the school and year is checked against the
            ' user's role below.
            For Each Turma In ServicoTurma.DaListaTurmasDisponiveis(_IDEscola, _AnoLectivoInteiro, 2, _AnoCurricular123)

                Dim AdicionaTurma As Boolean = False
                'VERIFICAR PERMISSOES DO PROFESSOR CASO SEJA ESSE O CASO
                Select Case True
                    ' With any role, a class is kept only if it is in that role's list; with no
                    ' role, every available class is kept. Example: a plain professor whose list
                    ' is {A, B}, with available classes {A, B, C}, yields [A, B].
                    Case E_DirectorCurso, E_DirectorTurma, EP
                        If TurmasProfessor.Contains(Turma.PK_Turma) Then AdicionaTurma = True
                    Case Else
                        AdicionaTurma = True
                End Select

                If AdicionaTurma Then ArrTurmas.Add(Turma.PK_Turma)

            Next

        Else

            ' Single-class mode needs a class selected in the session; otherwise the message is
            ' left for GeraRelatorio.
            If _IDTurma = 0 Then
                _ErroBarraProgresso = "Não selecionou a turma"
                Exit Sub
            Else
                ArrTurmas = {_IDTurma}.ToList
            End If
        End If


        ' An empty list, for example a director with no matching classes, ends the task with a
        ' message instead of an empty PDF.
        If ArrTurmas.Count = 0 Then
            _ErroBarraProgresso = "Não existem turmas para imprimir"
            Exit Sub
        End If

        ' Example with 3 classes: MaxSteps is 5 and the bar spans 1 to 5. The loop reports 2, 3
        ' and 4 as "A gerar 1 de 3" through "A gerar 3 de 3", then step 5 reports "Finalizado".
        Dim MaxSteps = ArrTurmas.Count + 2 ' tem um inicial para começar e mais um depois de já ter as turmas todas 

        If PBar IsNot Nothing Then Me.PBar.SetMinMaxProgressBar(1, MaxSteps)
        Dim ct As Integer = 1

        For Each IDTurma In ArrTurmas
            ct += 1
            If PBar IsNot Nothing Then Me.PBar.ReportProgress(ct, Nothing, "A gerar " & ct - 1 & " de " & MaxSteps - 2)
            Dim RelTurma = ImprimeMapa090(IDTurma)
            ' A class with no missing summaries returns Nothing and adds no pages, so the merged
            ' PDF can cover fewer classes than the progress count.
            If RelTurma IsNot Nothing Then _ListaPDF.Add(RelTurma)
        Next

        If PBar IsNot Nothing Then Me.PBar.ReportProgress(MaxSteps, Nothing, "Finalizado")

    End Sub


    ''' <summary>
    ''' Completion callback: closes the bar first, then shows the error, the empty-data warning or
    ''' the merged result.
    ''' </summary>
    Private Sub GeraRelatorio()

        If PBar IsNot Nothing Then Me.PBar.CloseAndDispose()
        ' Trim makes whitespace-only text count as no error.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' No streams means every processed class had no missing summaries in the range.
        If _ListaPDF.Count = 0 Then
            Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W("Não existem dados para imprimir", "Impressões")
        Else
            ' The streams are merged into one byte array, and the same file name is used whether
            ' one class or all classes were printed.
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
            If _send Then SendFile(_pdf, "Sumarios_Em_Falta_Todas_Turmas.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Sumarios_Em_Falta_Todas_Turmas", ".pdf", DownloadContentType.PDF))
        End If
        _send = True

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns the PDF stream for one class, or Nothing when the query finds no missing summaries.
    ''' </summary>
    Private Function ImprimeMapa090(ByVal IDTurma As Integer) As IO.Stream

        Dim PdfStream As IO.Stream = Nothing

        ' Passes 0 in the professor position, where P092 passes the chosen professor, and uses the
        ' snapshot dates and settings.
        Dim dt As DataTable = ServicoHorario.DaSumariosFaltamPeloHorario(_IDEscola, _AnoLectivoInteiro, IDTurma, 0, _Opcoes.DataInicio, _Opcoes.DataTermo, True, _SumariosPorHoraInicioFim)
        If dt.Rows.Count = 0 Then
            Return Nothing
        End If

        Dim nome = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        ' Using disposes the report after export; the exported stream is returned after the block.
        Using Relatorio As New P090_Relacao_Horarios_NaoElaborados_EntreDatas
            Relatorio.Database.Tables(0).SetDataSource(dt)
            Relatorio.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            Relatorio.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            'Cabeçalho
            Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_NomeImpressao) & "'"
            ' Text values are wrapped in single quotes so each formula becomes a Crystal string
            ' literal. Subreport 0 holds the header fields and subreport 1 the footer fields.
            Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(nome) & "'"
            Relatorio.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & (ServicoTurma.DaAnoInicioFimCurso(IDTurma)) & "'"

            ' ToShortDateString formats the range with the current culture's short date pattern.
            Relatorio.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & _Opcoes.DataInicio.ToShortDateString & " até " & _Opcoes.DataTermo.ToShortDateString & "'"
            Relatorio.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServicoTurma.DaNomeDaTurma(IDTurma, _AnoCurricular123)) & "'"

            'Rodapé
            Relatorio.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P090'"
            Relatorio.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
            Relatorio.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
            ' Concatenating the Boolean yields the bare text True or False, a Boolean formula
            ' rather than a quoted string.
            Relatorio.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

            ' Exports the filled report as PDF; ImprimeRelatorio adds the stream to _ListaPDF.
            PdfStream = Relatorio.ExportToStream(ExportFormatType.PortableDocFormat)
        End Using

        Return PdfStream

    End Function


End Class
