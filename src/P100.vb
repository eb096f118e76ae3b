' Builds the student card report for the class chosen in the session as a PDF, then downloads it
' or publishes it on the bus. The constructor sets the button text and tooltip and wires clicks to
' the private Print. The public Print(send) lets callers through IAmReportButton choose delivery
' with the _send flag. Print reads the card rows, class name, course name and start–end years from
' the DAL services, then fills the Crystal report's tables and formula fields. It exports a PDF
' stream and keeps the bytes in _pdf for the PDF property.
Imports System.Data.SqlClient
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL

Imports CrystalDecisions.CrystalReports.Engine

Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms

Imports InovarMais.Core.Shared
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.Querystring

Imports System.IO

Public Class P100
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Delivery choice read by Print: True sends the file as a download, False publishes it as a
    ''' message; it starts True so a plain button click downloads.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes of the last exported card PDF, returned by the PDF property; Nothing until a print
    ''' with a class selected has run.
    ''' </summary>
    Private _pdf As Byte()
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService


    Public Sub New(ByVal nomeMenu As String)

        NomeOriginalBotao = "P100"
        ' The visible text is resolved by EscolaService from the menu name and the report code,
        ' which is given both as the button name and as the code.
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P100")
        ButtonToolTip = "Cartão de estudante"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag holds only for this call and is set back to True afterwards, so later clicks
        ' download again.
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every ReportDataNeeded value is mapped to False, so this report asks for none of the
            ' optional data; the Integer loop value converts back to the enum key.
            For Each i As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(i) = False
            Next

            Return dict
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()


        Me.Cursor = Cursors.WaitCursor
        Dim Tabela As New DataTable
        Dim IDTurma As Integer = SessionHelper.GetFromSession().Report.FK_Turma
        Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(IDTurma, ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123)
        Dim Servico As New InovarProfissionalDAL.DAL.UtilService
        ' A class id of 0 means no class is chosen; the wait cursor set on entry is reset before
        ' leaving.
        If IDTurma = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não selecionou a turma para impressão.", "Impressões")
            Exit Sub
        End If
        Tabela = ServicoImpressoes.ImprimirCartaoEstudante(IDTurma)
        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
        ' The report document is disposed at End Using, so all data sources and formulas must be
        ' set and the export taken inside this block.
        Using relatorio As New P099_CartaoDeAluno()


            ' Indexes follow the report layout: main table 0 takes the card rows, while main table
            ' 1 and subreport 0 both take the school logos table.
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Database.Tables(0).SetDataSource(Tabela)
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Database.Tables(1).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Text formulas are assigned as single-quoted literals, e.g. a course name X becomes
            ' 'X'; free text goes through FazTexto before quoting.
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"


            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataDefinition.FormulaFields("Turma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            ' Ano is given an empty literal, so the formula evaluates to an empty string.
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataDefinition.FormulaFields("Ano").Text = "''"
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).DataDefinition.FormulaFields("NomeChefeServicosAdministrativos").Text = "'O(A) " & ApplicationHelper.GetFromApplication.Escola.TipoChefeServicosAdministrativos & "'"


            'MODELO
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P100'"
            ' Subreport 1 holds the model code and licensing footer, filled from the professional
            ' configuration.
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Concatenating with an empty string turns the setting into its text, e.g. True, which
            ' is passed without quotes so the formula is not a string literal.
            DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios & "")


            Dim drExport As Stream
            drExport = DirectCast(relatorio, CrystalDecisions.CrystalReports.Engine.ReportDocument).ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.PDF))

            ' The bytes are stored before delivery so the PDF property still returns them when
            ' Print(False) published the report instead of downloading it.
            _pdf = drExport.ToByteArray
            If _send Then SendFile(_pdf, "CartaoEstudante.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "CartaoEstudante", ".pdf", DownloadContentType.PDF))


        End Using
        Me.Cursor = Cursors.Default

    End Sub
End Class
