' Produces the list of missing lesson summaries for the class chosen in the session over a date
' range. Print(send) sets the send flag around a call to the parameterless Print. That method
' refuses to continue without a class and otherwise opens a date-range dialog bounded by the
' academic year. The dialog calls ImprimeMapa087, which reads the class again from the session and
' fetches the rows for the range. It then fills the report with course, course years and range
' text, and exports a PDF that is sent or published.
Imports InovarProfissionalDAL.DAL
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico

Public Class P087
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Declaraions"
    ''' <summary>
    ''' Read by ImprimeMapa087, which sees whatever value the flag holds when the dialog calls it.
    ''' </summary>
    Dim _send As Boolean = True
    Private _pdf As Byte()
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
#End Region

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P087"
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P087")

        Me.ButtonToolTip = "Relação de sumários em falta"
        Me.SetActionToPrintClick(New System.Action(AddressOf Print))
    End Sub

    ''' <summary>
    ''' The flag is restored to True once the parameterless Print returns, so plain button clicks
    ''' keep sending the file.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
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
    ''' All entries are False even though a class is required; the class check is made inside Print
    ''' instead.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each check As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(check) = False
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {
                NivelEnsino.Ensino_Profissional
            }
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim SESS = SessionHelper.GetFromSession
        ' Zero means no class is selected, so the dialog is never opened.
        If SESS.Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a turma.", "Impressões")
            Exit Sub
        End If
        ' The bounds run from 1 September of the academic year to 31 August of the next. Because &
        ' binds more loosely than +, for year N the upper text is 31-08- followed by N+1.
        Dim f As New JEscolherIntervaloDatasProfissional With {
            .Data_Minima = CDateMinha("01-09-" & SESS.AnoLectivoProfissional.AnoLectivoInteiro),
            .Data_Maxima = CDateMinha("31-08-" & SESS.AnoLectivoProfissional.AnoLectivoInteiro + 1),
            .PodeImprimir = AddressOf ImprimeMapa087
        }
        f.ShowDialog()

    End Sub


    Private Sub ImprimeMapa087(DataInicio As Date, DataFim As Date, ImpWord As Boolean, MostraDataImpressao As Boolean, AlunosPorNumeroProcesso As Boolean, TodasDisciplinasDoCurso As Boolean)
        Me.Cursor = Cursors.WaitCursor
        ' Read from the session at callback time rather than kept in a field.
        Dim IDTurma = SessionHelper.GetFromSession.Report.FK_Turma
        Dim APP = ApplicationHelper.GetFromApplication

        ' The range ends come straight from the dialog and go to the service with the
        ' curricular-year setting.
        Dim DT As DataTable = ServicoImpressoes.ImprimirMapa087(IDTurma, DataInicio, DataFim, APP.Config_profissional.AnoCurricular123)

        ' The cursor is reset before exiting, because the final reset is skipped on this path.
        If DT.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If
        ' The course name feeds the NomeCurso formula of subreport 0.
        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Using Rpt As New P087_RelacaoDeSumariosEmFalta
            Rpt.Database.Tables(0).SetDataSource(DT)
            Rpt.Subreports(0).Database.Tables(0).SetDataSource(APP.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rpt.Subreports(1).Database.Tables(0).SetDataSource(APP.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(APP.Escola_Profissional.NomeImpressao) & "'"
            Rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            Rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"

            ' ToShortDateString follows the current culture's short date pattern, so the printed
            ' range uses that format.
            Rpt.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & DataInicio.ToShortDateString & " até " & DataFim.ToShortDateString & "'"

            Rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P087'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(APP.Config_profissional.LicenciadoNosRelatorios) & "'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(APP.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = If(CStr(APP.Config_profissional.MostraLicencaNosRelatorios), "")
            ' Always exported as PDF, kept in PDF and sent as SumariosEmFalta.pdf when the send flag is set,
            ' otherwise published with ImprimeRelatorio.
            _pdf = Rpt.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.Pdf)).ToByteArray
            If _send Then Me.SendFile(_pdf, "SumariosEmFalta.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "SumariosEmFalta", ".pdf", DownloadContentType.Pdf))
        End Using
        ' Reached only after an export; the empty-data path restores the cursor itself.
        Me.Cursor = Cursors.Default
    End Sub


End Class
