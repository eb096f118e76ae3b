' Builds the summary register for one teacher in one chosen position, as a single PDF. Print opens
' a position chooser, and the dialog calls back into ImprimeMapa047 with the chosen position id.
' ImprimeMapa047 fills the report from the print service and from session and application data,
' then exports it to bytes kept in _pdf. The _send flag is state shared between Print(send) and
' that callback. It decides whether the bytes are downloaded or published on the bus for the
' session.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports InovarServices.CrystalReportsExtensions

Public Class P047 : Inherits ButtonReport_Profissional : Implements IAmReportButton
    ''' <summary>
    ''' Delivery mode read by ImprimeMapa047: True sends the PDF as a file download, False publishes
    ''' it as an ImprimeRelatorio message tagged with the session id.
    ''' </summary>
    Private _send As Boolean = True
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService()
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService()
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService()

    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P047"
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService()).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P047")
        ButtonToolTip = "Registo de Sumários"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Sets the delivery flag, runs the dialog flow, then puts the flag back to its True default
    ''' for later prints.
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
    ''' Every ReportDataNeeded value is mapped to False, so this report asks for no extra data;
    ''' class and teacher are taken from the session Report instead.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _needed = New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each drn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                _needed(drn) = False
            Next
            Return _needed
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.ProfissionalSemestral}
        End Get
    End Property

    ''' <summary>
    ''' Last exported PDF bytes, Nothing until ImprimeMapa047 has completed once; exposed through
    ''' PDF.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' The chooser is scoped to the current school and full academic year, with recovery-period
    ''' dates turned off; ImprimeMapa047 becomes its PodeImprimir callback, so printing only happens
    ''' once the user confirms a position.
    ''' </summary>
    Private Sub Print()
        Dim EscolherCargo = New JEscolherCargo With {.EscolherDatasEpocaRecuperacao = False, .ID_Escola = ApplicationHelper.GetFromApplication().Escola.ID, .AnoLectivo = SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro}
        EscolherCargo.PopulateForm()
        EscolherCargo.PodeImprimir = AddressOf ImprimeMapa047
        EscolherCargo.ShowDialog()
    End Sub

    ''' <summary>
    ''' Rows come from the session teacher (FK_Professor), the chosen position id and the full
    ''' academic year; the session class id and name only feed header formulas.
    ''' </summary>
    Private Sub ImprimeMapa047(IDCargo As Integer)
        ' The wait cursor is reset to Default at the end.
        Cursor = Cursors.WaitCursor
        Dim dt = New DataTable()
        Dim IDTurma = SessionHelper.GetFromSession().Report.FK_Turma
        Dim NomeTurma = SessionHelper.GetFromSession().Report.Nome_Turma
        dt = ServicoImpressoes.ImprimirMapa047(SessionHelper.GetFromSession().Report.FK_Professor, IDCargo, SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro)
        Using Report = New P047_Registo_Sumarios_Docente_Cargo()
            ' Main table 0 gets the service rows; both subreports get the same logo table.
            Report.Database.Tables(0).SetDataSource(dt)
            Report.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)
            Report.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Formula field text is a report formula, so string values are wrapped in single
            ' quotes to form string literals; free text is passed through FazTexto first.
            Report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Escola_Profissional.NomeImpressao) & "'"
            Report.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(ServicoCurso.DaNomeCursoPelaTurma(IDTurma)) & "'"
            Report.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"
            Report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoTexto & "'"
            Report.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            Report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P047'"
            Report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios) & "'"
            Report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' No quotes here: the configuration value is assigned as is rather than as a quoted
            ' string.
            Report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.GetFromApplication().Config_profissional.MostraLicencaNosRelatorios
            ' Exported to a PDF stream and turned into bytes, which are kept in _pdf so the PDF
            ' property returns them after printing.
            _pdf = Report.ExportToStream(DownloadContentType.PDF.ToCrystalFormat()).ToByteArray
            If _send Then SendFile(_pdf, "Registo_Sumarios_Cargo.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Registo_Sumarios_Cargo", ".pdf", DownloadContentType.PDF))
        End Using
        Cursor = Cursors.Default
    End Sub
End Class
