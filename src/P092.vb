' Builds a report of timetable summaries not yet written for one professor in the class selected
' in the session, over a chosen date range. Print checks that a class is selected, then opens a
' professor and date dialog whose PodeImprimir callback is ImprimeMapa092. ImprimeMapa092 queries
' with the chosen professor ID and dates and fills a Crystal report with a professor name field.
' It exports the report to _pdf, then downloads it or publishes it on the bus according to _send.
Imports System.Windows.Forms

Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarProfissionalDAL.DALDTOs
Imports InovarDestaques
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports SubSonic
Imports TaskBarEx

Public Class P092
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True downloads the PDF through SendFile; False publishes it on the bus.
    ''' </summary>
    Dim _send As Boolean = True

    Private _pdf As Byte()
    ''' <summary>
    ''' These service instances live as long as the button and are reused on every print.
    ''' </summary>
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New CursoService
    Private ServicoHorario As New InovarProfissionalDAL.DAL.HorariosService

    Public Sub New(ByVal nomeMenu As String)
        Me.NomeOriginalBotao = "P092"


        ' The displayed text comes from EscolaService using the menu name and the literal "P092".
        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P092")
        ButtonToolTip = "Relação de sumários não elaborados (professor)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Declared Overridable, so a derived class can change the levels this report lists.
    ''' </summary>
    Public Overridable ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.ESO__3o__CICLO}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is marked False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get

            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                res(item) = False
            Next
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Interface entry point: sets the delivery mode for the dialog flow, then restores _send to
    ''' True once Print returns.
    ''' </summary>
    Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub
    Private Sub Print()

        Dim mySession As SessionHelper = SessionHelper.GetFromSession()

        ' A class must be selected before the dialog opens; ImprimeMapa092 reads it again from the
        ' session.
        If SessionHelper.GetFromSession().Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a turma.", "Impressões")
            Exit Sub
        End If


        ' The date bounds span the school year: for year Y, "01-09-Y" to "31-08-" followed by Y+1,
        ' since + is evaluated before &. The selected class is passed to the dialog, which calls
        ' ImprimeMapa092 with the chosen professor and dates.
        Dim form = New JEscolherProfessorProfissional With {
            .Data_Minima = Utils.CDateMinha("01-09-" & mySession.AnoLectivoProfissional.AnoLectivoInteiro),
            .Data_Maxima = Utils.CDateMinha("31-08-" & mySession.AnoLectivoProfissional.AnoLectivoInteiro + 1),
            .id_Turma = mySession.Report.FK_Turma,
            .PodeImprimir = AddressOf ImprimeMapa092
        }
        form.PopulateForm()
        form.ShowDialog()
    End Sub

    ''' <summary>
    ''' Receives the professor's ID and name and the date range from the dialog, and builds and
    ''' delivers the PDF.
    ''' </summary>
    Private Sub ImprimeMapa092(ByVal IDProfessor As Integer, ByVal NomeProfessor As String, ByVal DataInicio As Date, ByVal DataFim As Date)

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' The class is read from the session at callback time rather than captured in Print.
        Dim IDTurma = SessionHelper.GetFromSession().Report.FK_Turma

        Dim myApp As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Passes the chosen professor ID in the position where P090 and P091 pass 0, along with
        ' the chosen dates.
        Dim dt As DataTable = ServicoHorario.DaSumariosFaltamPeloHorario(myApp.Escola.ID, SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro, IDTurma, IDProfessor, DataInicio, DataFim,
                                                                             True, myApp.Config_profissional.SumariosPorHoraInicioFim)

        ' With no rows the cursor is restored before warning, since the method exits before the
        ' final reset.
        If dt.Rows.Count = 0 Then
            Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Dim nome = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Using Relatorio As New P092_Relacao_Horarios_NaoElaborados_EntreDatas_PorProfessor
            Relatorio.Database.Tables(0).SetDataSource(dt)
            Relatorio.Subreports(0).Database.Tables(0).SetDataSource(myApp.Escola_Profissional.LogotiposRelatoriosDataTable)
            Relatorio.Subreports(1).Database.Tables(0).SetDataSource(myApp.Escola_Profissional.LogotiposRelatoriosDataTable)

            'Cabeçalho
            Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(myApp.Escola_Profissional.NomeImpressao) & "'"
            ' Text values are wrapped in single quotes so each formula becomes a Crystal string
            ' literal. Subreport 0 holds the header and subreport 1 the footer.
            Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(nome) & "'"
            Relatorio.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"
            Relatorio.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & DataInicio.ToShortDateString & " até " & DataFim.ToShortDateString & "'"
            ' The professor's name comes from the dialog as given, not looked up from the ID.
            Relatorio.DataDefinition.FormulaFields("Professor").Text = "'" & UtilsProfissional.FazTexto(NomeProfessor) & "'"
            Relatorio.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServicoTurma.DaNomeDaTurma(IDTurma, myApp.Config_profissional.AnoCurricular123)) & "'"

            'Rodapé
            Relatorio.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P092'"
            Relatorio.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(myApp.Config_profissional.LicenciadoNosRelatorios) & "'"
            Relatorio.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(myApp.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' The Boolean becomes the bare text True or False, a Boolean formula rather than a
            ' quoted string.
            Relatorio.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & myApp.Config_profissional.MostraLicencaNosRelatorios & ""

            ' The PDF bytes are kept in _pdf, which the PDF property exposes after delivery.
            _pdf = Relatorio.ExportToStream(DownloadContentType.PDF.ToCrystalFormat).ToByteArray
            ' The same file name is used for both download and bus publication.
            If _send Then SendFile(_pdf, "RelacaoSumariosNaoElaborados.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "RelacaoSumariosNaoElaborados", ".pdf", DownloadContentType.PDF))
        End Using

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

End Class
