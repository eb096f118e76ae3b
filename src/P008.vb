' Produces the training plan of a course spanning up to three school years, as PDF, Word or Excel.
' Print opens the JEscolherDadosP008 dialog and gives it Imprime as its PodeImprimir callback,
' which the dialog then calls with six options. Imprime reads the three class ids and years from
' the session's ReportProfissional, fetches the plan rows, picks one of three Crystal layouts,
' fills the report and subreports, and exports in the chosen format. _send decides between a
' download and a bus message, and the bytes of the last export stay in _pdf.
#Region "Imports"

Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarProfissionalDAL
Imports Relatorios.Profissional

#End Region

''' <summary>
''' [P008 - Plano de Formação]
''' </summary>
Public Class P008
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Chooses delivery in Imprime: True downloads through SendFile, False publishes
    ''' Msg.ImprimeRelatorio on the bus.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Last exported bytes in whatever format was chosen; PDF returns them even when they are Word
    ''' or Excel.
    ''' </summary>
    Private _pdf() As Byte
    Private ServicoCurso As New DAL.CursoService
    Private ServicoImpressoes As New DAL.ImpressoesService
    Private ServicoTurma As New DAL.TurmaService

#Region "Constructors"

    ''' <summary>
    ''' Registers the button under the code P008, with a caption from EscolaService for the menu
    ''' name and a fixed tooltip that also serves as the long report name.
    ''' </summary>
    Sub New(nomeMenu As String)

        NomeOriginalBotao = "P008"

        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P008")
        Me.ButtonToolTip = "Plano de Formação"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

    ''' <summary>
    ''' Sets the delivery choice for the dialog flow, then restores the default of True once Print()
    ''' returns.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

#Region "Implementations"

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

    ''' <summary>
    ''' Every ReportDataNeeded option maps to False, so the caller supplies no extra data; Imprime
    ''' takes the class ids from the session.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each dataOption As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                result(dataOption) = False
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#End Region

#Region "P008 - Plano de Formação"

    ''' <summary>
    ''' The dialog, not this method, triggers the report: it calls Imprime through PodeImprimir with
    ''' the options the user picked.
    ''' </summary>
    Private Sub Print()
        Dim PlanoFormacao As New JEscolherDadosP008
        PlanoFormacao.PodeImprimir = AddressOf Imprime
        PlanoFormacao.ShowDialog()
    End Sub

    ''' <summary>
    ''' The options come from the dialog. IncluirModulos and ModulosPorOrdemLecionada shape the
    ''' module rows, MostraHorasANQ and IncluirModulos choose the layout, and ImpWord and ImpExcel
    ''' choose the export format. ValoresEmTempos goes to the query and sets the hours column title.
    ''' </summary>
    Private Sub Imprime(IncluirModulos As Boolean, MostraHorasANQ As Boolean, ImpWord As Boolean, ImpExcel As Boolean, ModulosPorOrdemLecionada As Boolean, ValoresEmTempos As Boolean)

        Dim d As New DataTable()
        Dim STituloTurma = ""
        Dim Sessao = SessionHelper.GetFromSession
        Dim AppHelper = ApplicationHelper.GetFromApplication
        Me.Cursor = Cursors.WaitCursor

        ' Select Case True takes the first of the three course years whose text equals the
        ' session's current school year, and names the matching class. E.g. if only
        ' Cursos_AnoLectivo2 matches, the title is the name of Cursos_IDTurma2. If none matches,
        ' the title stays empty.
        Select Case True
            Case Sessao.ReportProfissional.Cursos_AnoLectivo1 = Sessao.AnoLectivoProfissional.AnoLectivoTexto
                STituloTurma = ServicoTurma.DaNomeDaTurma(Sessao.ReportProfissional.Cursos_IDTurma1, AppHelper.Config_profissional.AnoCurricular123)
            Case Sessao.ReportProfissional.Cursos_AnoLectivo2 = Sessao.AnoLectivoProfissional.AnoLectivoTexto
                STituloTurma = ServicoTurma.DaNomeDaTurma(Sessao.ReportProfissional.Cursos_IDTurma2, AppHelper.Config_profissional.AnoCurricular123)
            Case Sessao.ReportProfissional.Cursos_AnoLectivo3 = Sessao.AnoLectivoProfissional.AnoLectivoTexto
                STituloTurma = ServicoTurma.DaNomeDaTurma(Sessao.ReportProfissional.Cursos_IDTurma3, AppHelper.Config_profissional.AnoCurricular123)
        End Select

        ' All three class ids go to the query together with the school's natural module-order
        ' setting and the dialog's module, ordering and ValoresEmTempos flags.
        d = ServicoImpressoes.ImprimirPlanoFormacaoCurso(Sessao.ReportProfissional.Cursos_IDTurma1, Sessao.ReportProfissional.Cursos_IDTurma2, Sessao.ReportProfissional.Cursos_IDTurma3, IncluirModulos _
                                                         , AppHelper.Config_profissional.ConfigOrdemNAturalModulos, ModulosPorOrdemLecionada, ValoresEmTempos)

        'Parametros do relatório

        Dim rep As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        ' MostraHorasANQ wins over IncluirModulos and alone selects P08b. IncluirModulos without
        ' it gives P08a, and with both False the plain P08 layout is used.
        If IncluirModulos OrElse MostraHorasANQ Then
            If MostraHorasANQ Then
                rep = New P08b_PlanoFormacao
            Else
                rep = New P08a_PlanoFormacao
            End If
        Else
            rep = New P08_PlanoFormacao
        End If
        ' Using disposes the report document once the export and delivery are done or an exception
        ' leaves the block.
        Using rep
            rep.Database.Tables(0).SetDataSource(d)

            rep.Subreports(0).Database.Tables(0).SetDataSource(AppHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            rep.Subreports(1).Database.Tables(0).SetDataSource(AppHelper.Escola_Profissional.LogotiposRelatoriosDataTable)


            'Label informação da Escola 
            rep.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(AppHelper.Escola_Profissional.NomeImpressao) + "'"
            ' The header's years and course name always come from the first-year class,
            ' Cursos_IDTurma1, whichever year matched for the title.
            rep.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" + ServicoTurma.DaAnoInicioFimCurso(Sessao.ReportProfissional.Cursos_IDTurma1) + "'"
            rep.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" + UtilsProfissional.FazTexto(ServicoCurso.DaNomeCursoPelaTurma(Sessao.ReportProfissional.Cursos_IDTurma1)) + "'"

            rep.DataDefinition.FormulaFields("NomeTurma").Text = "'" + UtilsProfissional.FazTexto(STituloTurma) + "'"

            ' The three year labels are printed as string literals taken directly from the session
            ' values.
            rep.DataDefinition.FormulaFields("Ano1").Text = "'" + Sessao.ReportProfissional.Cursos_AnoLectivo1 + "'"
            rep.DataDefinition.FormulaFields("Ano2").Text = "'" + Sessao.ReportProfissional.Cursos_AnoLectivo2 + "'"
            rep.DataDefinition.FormulaFields("Ano3").Text = "'" + Sessao.ReportProfissional.Cursos_AnoLectivo3 + "'"

            ' Without ValoresEmTempos, the column title keeps whatever the report layout defines.
            If ValoresEmTempos Then
                rep.DataDefinition.FormulaFields("TituloColunaHoras").Text = "'TOTAL TEMPOS'"
            End If
            'Classificação documental

            rep.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P008'"
            rep.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(AppHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            rep.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(AppHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Concatenating with an empty string passes the setting as an unquoted formula value
            ' rather than a string literal.
            rep.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = AppHelper.Config_profissional.MostraLicencaNosRelatorios & ""

            ' Word takes precedence over Excel if both flags are set, and PDF is the fallback.
            ' Each branch stores the bytes in _pdf and delivers them with the matching extension
            ' and content type.
            If ImpWord Then
                _pdf = rep.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.Word)).ToByteArray
                If _send Then SendFile(_pdf, "Plano_Formacao.doc", DownloadContentType.Word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Plano_Formacao", ".doc", DownloadContentType.Word))
            ElseIf ImpExcel Then
                _pdf = rep.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.Excel)).ToByteArray
                If _send Then SendFile(_pdf, "Plano_Formacao.xls", DownloadContentType.Excel) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Plano_Formacao", ".xls", DownloadContentType.Excel))
            Else
                _pdf = rep.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.Pdf)).ToByteArray
                If _send Then SendFile(_pdf, "Plano_Formacao.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Plano_Formacao", ".pdf", DownloadContentType.Pdf))

            End If
        End Using
        ' The wait cursor set at the start is restored only after the report has been delivered.
        Me.Cursor = Cursors.Default
    End Sub

#End Region


End Class
