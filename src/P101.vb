' Produces the report of hours taught by teachers over a chosen date range as one PDF. Print opens
' a date-range dialog bounded by the current school year and gives it ImprimeMapa101 as the
' callback. That method collects either every teacher of the session's class, when the object was
' built with _MenuTurmas True, or the single teacher held in the session. It asks GeraMapa101 for
' one PDF stream per teacher. Teachers with no rows yield Nothing and are skipped, and the
' remaining streams are merged into _pdf, then downloaded or published according to _send.
Imports System.Data.SqlClient
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL

Imports CrystalDecisions.CrystalReports.Engine

Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms

Imports System.IO

Public Class P101
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True downloads the merged file, False publishes it on the bus; Print(send) sets it for one
    ''' call.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' When True, the report covers every teacher of the class selected in the session instead of
    ''' the one selected teacher.
    ''' </summary>
    Private MenuTurmas As Boolean
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Public Sub New(ByVal nomeMenu As String, Optional ByVal _MenuTurmas As Boolean = False)

        NomeOriginalBotao = "P101"
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P101")
        ButtonToolTip = "Relação de horas lecionadas pelo docente"
        MenuTurmas = _MenuTurmas

        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        ' _send is put back to True once Print returns.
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

        Dim AnoLectivo = SessionHelper.GetFromSession().AnoLectivoProfissional


        ' Bounds span the school year: for AnoLectivoInteiro 2023 the dialog allows 01-09-2023 to
        ' 31-08-2024; + binds tighter than &, so the year is incremented before concatenation.
        Dim Form = New JEscolherIntervaloDatasProfissional() With {.Data_Minima = Utils.CDateMinha("01-09-" & AnoLectivo.AnoLectivoInteiro), _
                                                                   .Data_Maxima = Utils.CDateMinha("31-08-" & AnoLectivo.AnoLectivoInteiro + 1), _
                                                                   .PodeImprimir = AddressOf ImprimeMapa101}
        Form.ShowDialog()

    End Sub

    ''' <summary>
    ''' Runs with the dates picked in the dialog; each teacher becomes one stream in ListaPDFs, in
    ''' table order for the class case.
    ''' </summary>
    Private Sub ImprimeMapa101(ByVal DataDe As Date, ByVal DataAte As Date, ByVal ImpWord As Boolean, ByVal MostraDataImpressao As Boolean, ByVal AlunosPorNumeroProcesso As Boolean, ByVal TodasDisciplinasDoCurso As Boolean)
        Me.Cursor = Cursors.WaitCursor
        Dim ListaPDFs As New List(Of Stream)
        If MenuTurmas Then
            Dim Tabela As DataTable = New ProfessorService().DaListaProfessoresTurma(SessionHelper.GetFromSession().Report.FK_Turma)
            For Each DR As DataRow In Tabela.Rows
                ' DataRow values are passed loosely typed; IDProfessor converts to Integer and
                ' Professor to String on the call.
                Dim P As Stream = GeraMapa101(DR("IDProfessor"), DR("Professor"), DataDe, DataAte)
                If P IsNot Nothing Then ListaPDFs.Add(P)
            Next
        Else
            Dim P As Stream = GeraMapa101(SessionHelper.GetFromSession().Report.FK_Professor, SessionHelper.GetFromSession().Report.Nome_Professor, DataDe, DataAte)
            If P IsNot Nothing Then ListaPDFs.Add(P)
        End If

        ' When no teacher has rows, nothing is merged and only the no-data warning is shown,
        ' leaving _pdf from any earlier run unchanged.
        If ListaPDFs.Count > 0 Then
            ' All streams are joined into one PDF in list order, so a class prints each teacher's
            ' section one after another.
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, ListaPDFs, False)
            If _send Then SendFile(_pdf, "Horas_Leccionadas_Turmas.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Leccionadas_Turmas", ".pdf", DownloadContentType.PDF))
        Else
            MyMsg.W("Não existem dados para imprimir", "Impressões")
        End If

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Builds one teacher's report for the date range and returns its PDF stream, or Nothing when
    ''' the query yields no rows so the caller can skip it.
    ''' </summary>
    Private Function GeraMapa101(ByVal IDProfessor As Integer, ByVal NomeProfessor As String, ByVal DataDe As Date, ByVal DataAte As Date) As Stream
        Dim sessao = SessionHelper.GetFromSession()
        Dim aplicacao = ApplicationHelper.GetFromApplication()

        Dim Relatorio As Stream = Nothing
        ' The configuration flag picks both the query variant and which of two Crystal layouts is
        ' used.
        Dim SumariosPorHoraInicioFim As Boolean = aplicacao.Config_profissional.SumariosPorHoraInicioFim
        Dim AnoLectivo As Integer = sessao.AnoLectivoProfissional.AnoLectivoInteiro
        Dim Tabela As DataTable = New DataTable

        ' Dates are cut to their date part so the range compares whole days.
        Tabela = ServicoImpressoes.ImprimirMapa101(IDProfessor, AnoLectivo, CDate(DataDe).Date, CDate(DataAte).Date, UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo, aplicacao.Config_profissional.AnoCurricular123, SumariosPorHoraInicioFim)
        If Tabela.Rows.Count = 0 Then
            Return Nothing
        End If

        Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

        If SumariosPorHoraInicioFim = False Then
            rpt = New P0101_Relacao_Horas_Leccionadas_Docente()
        Else
            rpt = New P0101_RelacaoHorasLecionadasDocenteSemTempo()
        End If

        Dim TemAulasConjuntas As Boolean = False
        ' Rows whose AulasConjuntas is non-zero mark joint lessons; one such row is enough to set
        ' TemAulasConjuntas.
        Dim DR() As DataRow = Tabela.Select("AulasConjuntas <> 0")
        If DR IsNot Nothing AndAlso DR.Count > 0 Then
            TemAulasConjuntas = True
        End If

        ' The document is disposed at End Using, so the export is taken inside the block.
        Using rpt

            rpt.Database.Tables(0).SetDataSource(Tabela)
            rpt.Subreports(0).Database.Tables(0).SetDataSource(aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)
            rpt.Subreports(1).Database.Tables(0).SetDataSource(aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable)

            rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(aplicacao.Escola_Profissional.NomeImpressao) & "'"
            ' Course and start–end years are set to empty literals in the header subreport, which
            ' still shows the school name.
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "''"
            rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "''"


            rpt.DataDefinition.FormulaFields("NomeProfessor").Text = "'" & UtilsProfissional.FazTexto(NomeProfessor) & "'"
            rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            ' Period caption as one literal: 'De ' plus the start date plus ' Até ' plus the end
            ' date, each in the current culture's short date format.
            rpt.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & DataDe.ToShortDateString & " Até " & DataAte.ToShortDateString & "'"
            ' The TemAulasConjuntas formula is set only for the start–end time layout, passed as
            ' unquoted True or False.
            If SumariosPorHoraInicioFim = True Then
                rpt.DataDefinition.FormulaFields("TemAulasConjuntas").Text = CStr(TemAulasConjuntas & "")
            End If
            rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P101'"
            rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(aplicacao.Config_profissional.LicenciadoNosRelatorios) & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(aplicacao.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(aplicacao.Config_profissional.MostraLicencaNosRelatorios & "")

            Relatorio = rpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)

        End Using

        Return Relatorio
    End Function
End Class
