' Three report buttons for professional courses, each built from a Crystal Reports document: P068
' prints students' personal data for a class and records that access in an RGPD log, P069 prints a
' monthly list of unjustified and/or justified absences, and P070 prints the minutes of a course
' council meeting. Each button follows the same path. The constructor sets the button text and
' tooltip and wires the click to the parameterless Print. Print checks the selection held in the
' session and opens a dialog. The dialog's callback loads DataTables, fills the report's tables
' and formula fields, and exports the result. The class or minutes chosen in the session
' (Report.FK_Turma, ReportProfissional) is the state that the dialog and its callback share.
#Region " Imports "

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarServices.EnsinoBasico.Reports
Imports Telerik.Reporting.XmlSerialization
Imports Telerik.Reporting
Imports InovarAlunos.Relatorios.Crystal
Imports Gizmox.WebGUI.Forms

Imports InovarDal
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico.Impressao

#End Region


''' <summary>
''' Report button for the personal data of the students in the session's selected class, printed
''' through the PrePrint dialog and logged for RGPD.
''' </summary>
Public Class P068
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Set by Print(send) and handed to PublishWithFileName when the report is published.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Bytes from the last successful publish, exposed through PDF; Nothing until a print
    ''' completes.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Class id copied from the session when the button is clicked, so the PrePrint callback works
    ''' on the class that was selected at click time.
    ''' </summary>
    Private _idTurma As Integer = 0


    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P068"
        ' The visible caption comes from EscolaService using the menu name and the code P068;
        ' NomeReduzidoRelatorio returns this same text.
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P068")
        Me.ButtonToolTip = "Dados Pessoais dos Alunos"
        ' A click runs the parameterless Print, which validates the selection and then opens
        ' PrePrint.
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Entry point for callers outside the button; it stores the send flag and then runs the same
    ''' flow as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' A new dictionary is built on each read, with every ReportDataNeeded value mapped to False,
    ''' so this report asks for no extra data.
    ''' </summary>
    ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim l As New Generic.Dictionary(Of ReportDataNeeded, Boolean)

            For Each c In [Enum].GetValues(GetType(ReportDataNeeded))
                l(CType(c, ReportDataNeeded)) = False
            Next

            Return l

        End Get
    End Property

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The report is offered only for the professional course level.
            Return {InovarServices.EnsinoBasico.NivelEnsino.CursoProfissional}
        End Get
    End Property

    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' First stage of printing; a class id of 0 means no class is selected, and the method stops
    ''' with a warning.
    ''' </summary>
    Private Sub Print()
        ' Users flagged E_GALMELIO get neither a message nor the pre-print dialog. The click
        ' does nothing for them.
        If Not (SessionHelper.GetFromSession.User.E_INOVAR) Then
            Me._idTurma = SessionHelper.GetFromSession.Report.FK_Turma
            If (Me._idTurma = 0) Then
                MyMsg.W("Não indicou a turma que pretende imprimir.", "Impressões")
                Return
            End If
            ' Only the PDF_DOC_Excel option is offered, and the dialog calls back into
            ' Print(PrePrintDTO) with the user's choices.
            Dim opcao As PrePrint.Opcao() = {PrePrint.Opcao.PDF_DOC_Excel}
            PrePrint.Open(AddressOf Print, opcao)
        End If
    End Sub

    ''' <summary>
    ''' Builds the report: it loads the class's students, turns them into the P068 table, saves the
    ''' RGPD log, fills the Crystal document and publishes it in the format chosen in PrePrint.
    ''' </summary>
    Private Sub Print(prePrint As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor

        Dim dt As New DataTable

        Dim lAlunos = ServicoTurma.DaListaAlunosTurma(Me._idTurma)
        dt = ServicoImpressoes.ImprimirMapa068(lAlunos)

        ' With no rows, the cursor is restored before the warning; _pdf keeps whatever value it
        ' held before.
        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem Alunos para imprimir.", "Impressões")
            Exit Sub
        End If

        ' Distinct collapses repeated student ids, so each student appears once in the access log.
        Dim lfkAlunos As List(Of Integer) = lAlunos.Select(Function(x) x.FK_Aluno).Distinct.ToList

        ' The log is written before the report is rendered, so it is saved even if a later step
        ' throws.
        SaveRGPD(lfkAlunos)


        ' The AnoCurricular123 setting is passed to the service that formats the class name.
        Dim nomeTurma As String = Me.ServicoTurma.DaNomeDaTurma(Me._idTurma, ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123)
        Dim nomeCurso As String = Me.ServicoCurso.DaNomeCursoPelaTurma(Me._idTurma)

        ' The Using block disposes the report document once it has been published.
        Using numero As New P068_Dados_Pessoais_Aluno

            ' The main table receives the student data, and subreports 0 and 1 both receive the
            ' school's logo table.
            numero.Database.Tables(0).SetDataSource(dt)
            numero.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            numero.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)


            ' Crystal formula text is a string literal wrapped in single quotes; the school,
            ' course and class names pass through FazTexto before quoting.
            numero.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
            numero.Subreports(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(nomeCurso) & "'"

            numero.Subreports(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & Me.ServicoTurma.DaAnoInicioFimCurso(Me._idTurma) & "'"


            numero.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"
            numero.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(nomeTurma) & "'"


            numero.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P068'"
            numero.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            numero.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios & "'"

            ' Concatenating the Boolean with "" yields "True" or "False", which the formula reads
            ' as a Boolean literal.
            numero.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios & ""

            ' The page is added with the chosen format, and PublishWithFileName returns the bytes
            ' that are kept in _pdf.
            Me.AddPage(numero, prePrint.Formato)

            Me._pdf = Me.PublishWithFileName(_send, prePrint, "Dados_Pessoais_Aluno")

        End Using

        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Writes one RGPD log entry that covers every listed student, naming the six personal-data
    ''' fields exposed by this report, the caller's IP and the current user's entity.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))

        Dim props As List(Of String) = {"Doc. Identificação", "Data Nascimento", "NIF", "NISS", "Nº Sistema Saude", "NIB"}.ToList

        Dim listaEntidade = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)

        Dim llogs As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)

        ' Combines the short and long report names; with a caption of "P068" the name is
        ' "P068-Dados Pessoais dos Alunos".
        Dim NomeRelatorio As String = $"{NomeReduzidoRelatorio}-{NomeExtensoRelatorio}"

        llogs.Add(RGPD_Helper.BuildLog(Me.GetCallerIP, NomeRelatorio, listaEntidade, props, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If llogs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(llogs)

    End Sub

End Class

''' <summary>
''' Report button for a month's absence list for the session's class, with month, sort order and
''' absence types chosen in JEscolherDadosP069.
''' </summary>
Public Class P069
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True

    Private _pdf As Byte()

    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P069"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        Me.ButtonToolTip = "Relação de Faltas Injustificadas e/ou Justificadas - Diário"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        ' _send is restored to True once Print returns, so later clicks go back to the default.
        _send = True
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim l As New Generic.Dictionary(Of ReportDataNeeded, Boolean)

            For Each c In [Enum].GetValues(GetType(ReportDataNeeded))
                l(CType(c, ReportDataNeeded)) = False
            Next

            Return l

        End Get
    End Property

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.CursoProfissional}
        End Get
    End Property

    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Requires a class in the session. It loads the table of school-year months into the dialog,
    ''' and the dialog calls ImprimeMapa069 with the user's choices.
    ''' </summary>
    Private Sub Print()
        If SessionHelper.GetFromSession.Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a Turma.", "Impressões")
            Exit Sub
        End If

        Dim dt As New DataTable
        dt = Me.ServicoUtil.DaTabelaMesesLectivos

        Dim j As New JEscolherDadosP069
        j.DT_Meses = dt
        j.PopulateForm()
        j.PodeImprimir = AddressOf Me.ImprimeMapa069

        j.ShowDialog()

    End Sub

    ''' <summary>
    ''' Builds the absence report for one month. It reads the class from the session at callback
    ''' time, resolves the calendar year of the month, builds the day list and the absence-type
    ''' filter, and then fills and exports the report.
    ''' </summary>
    Private Sub ImprimeMapa069(IDMes As Integer, NomeMes As String, OrdemNumeroTurma As Boolean, FI As Boolean, FJ As Boolean)
        Dim dt As New DataTable
        Dim dts As New DataSet

        Me.Cursor = Cursors.WaitCursor

        Dim sessao = SessionHelper.GetFromSession
        Dim aplicacao = ApplicationHelper.GetFromApplication

        Dim idTurma As Integer = sessao.Report.FK_Turma
        Dim nomeTurma As String = Me.ServicoTurma.DaNomeDaTurma(idTurma, aplicacao.Config_profissional.AnoCurricular123)

        Dim sumarioPorHoraInicioFim As Boolean = aplicacao.Config_profissional.SumariosPorHoraInicioFim
        Dim ano_lectivo As Integer = New InovarProfissionalDAL.DAL.Turma(idTurma).AnoLectivo

        ' Months 9 to 12 belong to the school year's starting year and all other months to the
        ' next one. For a class whose AnoLectivo is N, month 10 gives N and month 3 gives N+1.
        Dim periodoLectivo As Integer = 0
        Select Case IDMes
            Case 9, 10, 11, 12
                periodoLectivo = ano_lectivo
            Case Else
                periodoLectivo = ano_lectivo + 1
        End Select

        ' Each string in this list becomes one formula field, Dia1 to DiaN, further down, so the
        ' report must define a Dia field for every index the month can produce.
        Dim l_datas_Trabalhar As List(Of String) = Me.ServicoUtil.ConstroiListaDiasMes(IDMes, periodoLectivo, True, True)

        ' Absence type 1 stands for FI and 4 for FJ. With both flags set, the title becomes
        ' "Injustificadas e Justificadas" and the list is {1, 4}. With neither flag set, the list
        ' is {0} and the title stays empty.
        Dim lTipoFalta As New List(Of Integer)
        Dim titulo As String = ""
        If FI Then
            lTipoFalta.Add(1)
            titulo = "Injustificadas"
        End If

        If FJ Then
            If Trim(titulo) = "" Then
                titulo = "Justificadas"
            Else
                titulo = titulo & " e Justificadas"
            End If
            lTipoFalta.Add(4)
        End If
        If lTipoFalta.Count = 0 Then lTipoFalta.Add(0)

        dt = Me.ServicoImpressoes.ImprimirMapa069(idTurma, IDMes, l_datas_Trabalhar, periodoLectivo, sumarioPorHoraInicioFim, lTipoFalta)

        ' With no rows, the cursor is reset and nothing is exported; _pdf keeps whatever value it
        ' held before.
        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem Alunos para imprimir.", "Impressões")
            Exit Sub
        Else
            ' Rows are sorted by NumMatricula or by Nome, as chosen in the dialog.
            If OrdemNumeroTurma Then
                dt.OrderBy("NumMatricula", True)
            Else
                dt.OrderBy("Nome", True)
            End If
        End If

        Dim nomeCurso As String = Me.ServicoCurso.DaNomeCursoPelaTurma(idTurma)

        Dim rptReportDocument As ReportDocument = Nothing

        ' The SumariosPorHoraInicioFim setting picks the layout, and the same value was passed to
        ' ImprimirMapa069 so that the data and the layout match.
        If Not sumarioPorHoraInicioFim Then
            rptReportDocument = New P069_Relacao_Faltas_Injustificadas_PorDia
        Else
            rptReportDocument = New P069_RelacaoFaltasInjustificadasPorDiaSemTempo
        End If

        ' The Using block disposes whichever layout was created, once the PDF bytes have been
        ' taken.
        Using rptReportDocument

            rptReportDocument.Database.Tables(0).SetDataSource(dt)
            rptReportDocument.Subreports(0).Database.Tables(0).SetDataSource(aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)
            rptReportDocument.Subreports(1).Database.Tables(0).SetDataSource(aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)


            rptReportDocument.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(aplicacao.Escola_Profissional.NomeImpressao) & "'"
            rptReportDocument.Subreports(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(nomeCurso) & "'"
            rptReportDocument.Subreports(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & Me.ServicoTurma.DaAnoInicioFimCurso(idTurma) & "'"

            rptReportDocument.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rptReportDocument.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(nomeTurma) & "'"

            rptReportDocument.DataDefinition.FormulaFields.Item("Mes").Text = "'" & NomeMes & "'"
            rptReportDocument.DataDefinition.FormulaFields.Item("TipoFalta").Text = "'" & titulo & "'"

            ' The loop is zero-based while the field names start at 1; a month with 30 entries
            ' fills Dia1 to Dia30.
            For idDia As Integer = 0 To l_datas_Trabalhar.Count - 1
                rptReportDocument.DataDefinition.FormulaFields.Item("Dia" & (idDia + 1)).Text = "'" & l_datas_Trabalhar(idDia) & "'"
            Next

            rptReportDocument.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P069'"
            rptReportDocument.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(aplicacao.Config_profissional.LicenciadoNosRelatorios) & "'"
            rptReportDocument.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & aplicacao.Config_profissional.NomeEmpresaNosRelatorios & "'"

            rptReportDocument.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = aplicacao.Config_profissional.MostraLicencaNosRelatorios & ""

            ' Always exported as PDF and kept in _pdf. When _send is True the file goes to the
            ' user; otherwise an ImprimeRelatorio message carrying the bytes and the session id is
            ' published on Bus.
            _pdf = rptReportDocument.ExportToStream(CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.AdobePdf)).ToByteArray
            If _send Then SendFile(_pdf, "Relacao_Faltas_FI_FJ.pdf", DownloadContentType.AdobePdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Relacao_Faltas_FI_FJ", ".pdf", DownloadContentType.AdobePdf))

        End Using

        Me.Cursor = Cursors.Default

    End Sub

End Class

''' <summary>
''' Report button for the minutes of a course council meeting: it prints the minutes selected in the
''' session, with options from JEscolherProfessoresP070.
''' </summary>
Public Class P070
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True

    Private _pdf As Byte()


    Private servicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService

    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P070"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P070")
        Me.ButtonToolTip = "Ata da reunião do conselho de curso"
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get

    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Overridable, unlike the matching members of P068 and P069, so a derived button can offer
    ''' other levels.
    ''' </summary>
    Overridable ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.CursoProfissional}
        End Get
    End Property

    ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim l As New Generic.Dictionary(Of ReportDataNeeded, Boolean)

            For Each c In [Enum].GetValues(GetType(ReportDataNeeded))
                l(CType(c, ReportDataNeeded)) = False
            Next

            Return l

        End Get
    End Property

    ''' <summary>
    ''' Opens the options dialog without checking the session first; the selection is validated
    ''' inside ImprimeMapa070.
    ''' </summary>
    Private Sub Print()
        Dim j As New JEscolherProfessoresP070
        j.PodeImprimir = AddressOf Me.ImprimeMapa070
        j.ShowDialog()
    End Sub

    ''' <summary>
    ''' Builds the minutes. It validates the selected minutes id, loads the agenda, the attendance
    ''' data and the topics text, formats the date and the time/room line, chooses a layout and
    ''' exports to Word or PDF.
    ''' </summary>
    Private Sub ImprimeMapa070(ProfessoresDoCurso As Boolean, AssinaturasSeparadas As Boolean, GerarWord As Boolean, NaoImprimeData As Boolean, ColocaNumeracaoOrdemTrabalhos As Boolean, MostraTurma As Boolean, incluirAnexos As Boolean, lIdDisciplinas As List(Of Integer), nomeReduzido As Boolean)

        Me.Cursor = Cursors.WaitCursor

        Dim sessao = SessionHelper.GetFromSession
        Dim aplicacao = ApplicationHelper.GetFromApplication

        Dim idTurma As Integer = sessao.Report.FK_Turma
        ' The class label joins the session's year name and class name with a space.
        Dim nomeTurma As String = sessao.ReportProfissional.NomeAnoDoProfissional & " " & sessao.Report.Nome_Turma

        Dim IDActa As Integer = sessao.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDC
        ' An id of 0 means no minutes are selected, so the method stops before any data is loaded.
        If IDActa = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não selecionou a ata para impressão.", "Impressões")
            Exit Sub
        End If

        Dim dt_OrdensTrabalho = InovarServices.Profissional.P50eP50b.GetOrdemTrabalhosAtaDC(IDActa, ColocaNumeracaoOrdemTrabalhos)

        ' The flag is inverted before being passed, so ProfessoresDoCurso = True sends False as
        ' that argument.
        Dim dt As DataTable = InovarServices.Profissional.P50eP50b.ImprimirActasDC(IDActa, Not ProfessoresDoCurso, idTurma, lIdDisciplinas, nomeReduzido)

        ' A one-column string table that CheckTamanhoTextoAta fills from the minutes text; it
        ' feeds the CR_AsuntosTratadosDeliberados subreport.
        Dim dtAsuntosTratados As New DataTable
        dtAsuntosTratados.Columns.Add("AssuntosTratadosActa", GetType(String))
        dtAsuntosTratados.AcceptChanges()

        '! Verifica texto 
        Dim acta As New InovarProfissionalDAL.DAL.ActasDireccaoCurso(IDActa)
        Dim servicoImpressoesNew = New InovarProfissionalDAL.DAL.ImpressoesServiceNew
        servicoImpressoesNew.CheckTamanhoTextoAta(acta.Acta, dtAsuntosTratados)

        Dim nomeCurso As String = Me.ServicoCurso.DaNomeCursoPelaTurma(idTurma)

        ' The president's and secretary's names are loaded from the professor ids stored on the
        ' minutes.
        Dim nomeResponsavel As String = New InovarProfissionalDAL.DALIDENT.Professor(acta.Fk_Presidente).Nome
        Dim nomeSecretario As String = New InovarProfissionalDAL.DALIDENT.Professor(acta.Fk_Secretario).Nome

        ' Day and year are spelled out with PorExtenso2 and lowercased when placed in the
        ' formulas, while the month comes from DaNomeMes.
        Dim diaDoMes As String = Me.ServicoUtil.PorExtenso2(acta.Data.Day)
        Dim nomeMesAno As String = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(acta.Data.Month, False, True)
        Dim ano As String = Me.ServicoUtil.PorExtenso2(acta.Data.Year)

        Dim horaImpressao As String = ""
        ' A missing time or DateTime.MinValue leaves the time text empty.
        If acta.Hora IsNot Nothing AndAlso acta.Hora <> DateTime.MinValue Then
            horaImpressao = Helper.GetHoraEMinutosPorExtenso(acta.Hora)
        End If

        If acta.NomeSala IsNot DBNull.Value AndAlso acta.NomeSala IsNot Nothing AndAlso Trim(acta.NomeSala) <> "" Then
            ' The room is joined with ", na sala " after a time and with " na sala " when there is
            ' none; with no time and room B2 the text is " na sala B2".
            horaImpressao = horaImpressao & If(horaImpressao <> "", ", na sala ", " na sala ") & acta.NomeSala & ""
        End If

        Dim rptReportDocument As ReportDocument = Nothing

        ' AssinaturasSeparadas selects the layout that adds a page for the teachers' signatures.
        If AssinaturasSeparadas Then
            rptReportDocument = New P070_ActaConselhoCurso_Com_Pagina_Ass_Prof
        Else
            rptReportDocument = New P070_ActaConselhoCurso
        End If

        Dim listaAnexos As New List(Of String)

        ' Descriptions of the documents attached to the minutes are collected here and joined with
        ' line breaks into the Anexos formula.
        If incluirAnexos Then
            Dim servicoImagens As New InovarProfissionalDAL.DAL.ImagensService

            For Each d In servicoImagens.DaListaDocumentosAtas(IDActa, False)
                listaAnexos.Add(d.Descricao_Documento)
            Next

        End If

        Dim periodoLactivo = SemestresReportsHelper.GetNomePeriodoOuMomentoAtas_NAO_USAR_COM_PROGRESSBARD(
            idTurma, acta.Data, AppItem.Profissional_DC, acta.Pk_ActaDireccaoCurso, InovarDal.IdentOrmModel.Atas.TipoAta.Profissional_DC)

        Using rptReportDocument

            ' The agenda and topics subreports are addressed by name, while the logo subreports
            ' are addressed by index (2 and 3).
            rptReportDocument.Subreports("CR_OrdemTrabalhos.rpt").Database.Tables(0).SetDataSource(dt_OrdensTrabalho)
            rptReportDocument.Subreports("CR_AsuntosTratadosDeliberados.rpt").Database.Tables(0).SetDataSource(dtAsuntosTratados)

            rptReportDocument.Database.Tables(0).SetDataSource(dt)
            rptReportDocument.Subreports(2).Database.Tables(0).SetDataSource(aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)
            rptReportDocument.Subreports(3).Database.Tables(0).SetDataSource(aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)


            ' Text values in this report go through UiExtensions.ToCrystal instead of manual
            ' quoting.
            rptReportDocument.Subreports(2).DataDefinition.FormulaFields.Item("NomeEscola").Text = UiExtensions.ToCrystal(UtilsProfissional.FazTexto(aplicacao.Escola_Profissional.NomeImpressao), True)

            rptReportDocument.DataDefinition.FormulaFields.Item("AnoLectivo").Text = UiExtensions.ToCrystal(sessao.AnoLectivoProfissional.AnoLectivoTexto, True)

            rptReportDocument.DataDefinition.FormulaFields.Item("NomeCurso").Text = UiExtensions.ToCrystal(nomeCurso, True)

            rptReportDocument.DataDefinition.FormulaFields.Item("Periodo").Text = UiExtensions.ToCrystal(periodoLactivo, True)
            rptReportDocument.DataDefinition.FormulaFields.Item("Turma").Text = UiExtensions.ToCrystal(nomeTurma, True)

            rptReportDocument.DataDefinition.FormulaFields.Item("PresidenteEscola").Text = UiExtensions.ToCrystal(nomeResponsavel, True)
            rptReportDocument.DataDefinition.FormulaFields.Item("Secretario").Text = UiExtensions.ToCrystal(nomeSecretario, True)

            rptReportDocument.DataDefinition.FormulaFields.Item("DiaDoMes").Text = UiExtensions.ToCrystal(LCase(diaDoMes), True)
            ' Builds an ordinal label; minutes number 3 becomes '3ª'.
            rptReportDocument.DataDefinition.FormulaFields.Item("Numero").Text = "'" & acta.Numero & "ª'"
            rptReportDocument.DataDefinition.FormulaFields.Item("Mes").Text = UiExtensions.ToCrystal(nomeMesAno, True)
            rptReportDocument.DataDefinition.FormulaFields.Item("Ano").Text = UiExtensions.ToCrystal(LCase(ano), True)
            rptReportDocument.DataDefinition.FormulaFields.Item("HoraActa").Text = UiExtensions.ToCrystal(horaImpressao, True)

            rptReportDocument.DataDefinition.FormulaFields.Item("CargoDireccao").Text = UiExtensions.ToCrystal(aplicacao.Escola.TipoOrgaoGestao, True)

            rptReportDocument.DataDefinition.FormulaFields.Item("MostraTurma").Text = MostraTurma & ""
            rptReportDocument.DataDefinition.FormulaFields.Item("Anexos").Text = UiExtensions.ToCrystal(String.Join(Environment.NewLine, listaAnexos), True)


            rptReportDocument.Subreports(3).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P070'"
            rptReportDocument.Subreports(3).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = UiExtensions.ToCrystal(UtilsProfissional.FazTexto(aplicacao.Config_profissional.LicenciadoNosRelatorios), True)
            rptReportDocument.Subreports(3).DataDefinition.FormulaFields.Item("Empresa").Text = UiExtensions.ToCrystal(aplicacao.Config_profissional.NomeEmpresaNosRelatorios, True)

            rptReportDocument.Subreports(3).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = aplicacao.Config_profissional.MostraLicencaNosRelatorios & ""
            ' Prints the date unless NaoImprimeData is set, giving "True" or "False" as formula
            ' text.
            rptReportDocument.Subreports(3).DataDefinition.FormulaFields.Item("MostraDataImpressao").Text = (Not NaoImprimeData) & ""

            ' GerarWord exports a .doc and otherwise a .pdf; either stream is sent straight to the
            ' user.
            If GerarWord Then
                SendFile(rptReportDocument.ExportToStream(CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.MicrosoftWord)), "Ata_Conselho_Curso.doc", DownloadContentType.MicrosoftWord)
            Else
                SendFile(rptReportDocument.ExportToStream(CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.AdobePdf)), "Ata_Conselho_Curso.pdf", DownloadContentType.AdobePdf)
            End If

        End Using

        Me.Cursor = Cursors.Default

    End Sub
End Class
