' Builds the minutes of a class council meeting as a Crystal Reports document, and delivers it as
' a Word or PDF file. A click runs Print, which opens a selection dialog and hands ImprimeActa to
' it as the callback. ImprimeActa reads the selected minutes id from the session and loads the
' agenda, disciplines, classes, courses, officers and attachments. It then picks one of two report
' layouts, fills its subreports and formula fields, and exports the result. The bytes are kept in
' _pdf. The _send flag decides whether they go out as a download or are published on the bus.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.Profissional
Imports InovarServices.CrystalReportsExtensions

Public Class P050b
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    ''' <summary>
    ''' When True the export is sent to the user as a download; when False it is published as a
    ''' Msg.ImprimeRelatorio instead. Print(send) sets it only for one run.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds the last exported document, which is Word bytes when Word was chosen. It stays Nothing
    ''' until ImprimeActa has exported once.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' The button label comes from EscolaService using the menu name and the "P050b" code, and a
    ''' click is wired to the parameterless Print.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()

        NomeOriginalBotao = "P050b"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P050b")
        ButtonToolTip = "Ata de reunião de conselho de turma"

        SetActionToPrintClick(AddressOf Print)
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
    ''' Lets callers skip the download by passing False. The flag is reset to True as soon as
    ''' Print() returns, so the choice only affects an ImprimeActa callback that runs before then.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public Overridable ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() _
      Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the Secundario level is offered.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) _
     Implements IAmReportButton.NeededData
        Get
            ' Maps every ReportDataNeeded value to False, and builds a new dictionary on each
            ' read.
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each s As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(s) = False

            Next
            Return dic

        End Get
    End Property

    Dim servicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    ''' <summary>
    ''' Shared by the ImprimeActa callback: ServicoCurso supplies course names per class and
    ''' ServicoUtil spells out date numbers.
    ''' </summary>
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Dim ServicoUtil As New InovarProfissionalDAL.DAL.UtilService

    Private Sub Print()

        Dim form As New JEscolherDadosP050
        ' PodeImprimir must be set before ShowDialog, because the dialog calls it with the user's
        ' options to produce the report.
        form.PodeImprimir = AddressOf ImprimeActa
        form.PopulateForm()
        form.ShowDialog()
    End Sub

    ''' <summary>
    ''' Called by the dialog. TipoImp picks Word or PDF, TextoAtaNovaFolha picks the layout, and
    ''' lIdDisciplinas and nomeReduzido shape the disciplines table.
    ''' </summary>
    Private Sub ImprimeActa(ByVal TipoImp As DownloadContentType, ByVal TextoAtaNovaFolha As Boolean, ByVal NaoImprimeData As Boolean,
                            ByVal ColocaNumeracaoOrdemTrabalhos As Boolean, incluirAnexos As Boolean, lIdDisciplinas As List(Of Integer), nomeReduzido As Boolean)
        Me.Cursor = Cursors.WaitCursor

        Dim Sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Only Word gives a Word export; any other content type falls through to PDF.
        Dim BExportaWord As Boolean = TipoImp = DownloadContentType.Word

        Dim IDActa As Integer = Sessao.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDT
        Dim ActaDireccaoTurma = Sessao.ReportProfissional.Reporting_Actas_ActaDireccaoTurma
        ' An id of 0 means no minutes were selected in the session. The cursor is reset before
        ' returning, or it would stay on the wait cursor.
        If IDActa = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não selecionou a ata para impressão.", "Impressões")
            Return
        End If

        Dim DT_OrdemT As DataTable = P50eP50b.GetOrdemTrabalhosAtaDT(IDActa, ColocaNumeracaoOrdemTrabalhos)
        Dim DT As DataTable = P50eP50b.ImprimirActasDT(IDActa, True, lIdDisciplinas, nomeReduzido)

        ' This single-column table is filled by CheckTamanhoTextoAta from the minutes text and
        ' becomes the data of the discussed-topics subreport. Its column name must match that
        ' subreport.
        Dim AssuntosTratadosTable As New DataTable
        AssuntosTratadosTable.Columns.Add("AssuntosTratadosActa", GetType(String))
        AssuntosTratadosTable.AcceptChanges()

        Dim ATA As New InovarProfissionalDAL.DAL.EquipaPedagogicaActa(IDActa)


        ' A number "3" becomes "3ª"; a missing number leaves the field empty.
        Dim nActa As String = If(ATA.Numero Is Nothing, "", ATA.Numero & "ª")

        Dim servico As New InovarProfissionalDAL.DAL.ImpressoesServiceNew()
        servico.CheckTamanhoTextoAta(ATA.Acta, AssuntosTratadosTable)

        Dim colTurmas As InovarProfissionalDAL.DAL.EquipaPedagogicaActasTurmaCollection =
          New InovarProfissionalDAL.DAL.EquipaPedagogicaActasTurmaCollection().Where(InovarProfissionalDAL.DAL.EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, IDActa).Load()
        Dim lTurmas As List(Of Integer) = colTurmas.Select(Function(x) x.Fk_Turma).ToList

        Dim TurmaCurso As New List(Of String)
        Dim Cursos As New List(Of String)

        ' For each class of the minutes, its name goes into TurmaCurso and "name - course" into
        ' Cursos. For example, class "12A" on course "X" adds "12A" and "12A - X", which are later
        ' joined with ", " and with new lines.
        lTurmas.ForEach(
            Sub(x)
                Dim nomeTurma = New InovarProfissionalDAL.DAL.TurmaService().DaNomeDaTurma(x, False)
                TurmaCurso.Add(nomeTurma)
                Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(x)
                Cursos.Add(nomeTurma & " - " & NomeCurso)
            End Sub)

        Dim NomePresidente = New InovarProfissionalDAL.DALIDENT.Professor(ATA.Fk_Presidente).Nome
        Dim NomeSecretario = New InovarProfissionalDAL.DALIDENT.Professor(ATA.Fk_Secretario).Nome


        ' The day and year are written out in words with PorExtenso2, and the month comes from
        ' DaNomeMes.
        Dim DiaDataPorExtenso As String = ServicoUtil.PorExtenso2(ATA.Data.Day)
        Dim MesTexto As String = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(ATA.Data.Month, False, True)
        Dim AnoTextoPorExtenso As String = ServicoUtil.PorExtenso2(ATA.Data.Year)

        Dim HoraMinutosPorExtenso = InovarServices.EnsinoBasico.Impressao.Helper.GetHoraEMinutosPorExtenso(ATA.Hora)

        ' The room is added only when it is neither DBNull, Nothing nor blank, which gives text
        ' such as "<hour words>, na sala 5".
        If ATA.NomeSala IsNot DBNull.Value AndAlso ATA.NomeSala IsNot Nothing AndAlso Not Trim(ATA.NomeSala) = "" Then
            HoraMinutosPorExtenso &= ", na sala " & ATA.NomeSala
        End If


        Dim anexos As New List(Of String)

        ' Only the descriptions of the documents linked to the minutes are listed, and only when
        ' attachments were requested.
        If incluirAnexos Then
            Dim dalImagens As New InovarProfissionalDAL.DAL.ImagensService
            For Each documentoAta In dalImagens.DaListaDocumentosAtas(IDActa, True)
                anexos.Add(documentoAta.Descricao_Documento)
            Next
        End If

        Dim ATA_Report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
        ' The separate-page layout carries the disciplines in its own subreport. The other layout
        ' binds them to the main table (see the branch below).
        If (TextoAtaNovaFolha = True) Then
            ATA_Report = New P050b_Acta_Com_Pagina_Ass_Prof_PAlunos
        Else
            ATA_Report = New P050b_Acta_PAlunos
        End If

        ' The period name is taken from the first class of the minutes. First throws if the
        ' minutes have no classes.
        Dim periodo = SemestresReportsHelper.GetNomePeriodoOuMomentoAtas_NAO_USAR_COM_PROGRESSBARD(lTurmas.First, ATA.Data, AppItem.Profissional,
                                                                                                   ATA.Pk_EquipaPedagogicaActas, InovarDal.IdentOrmModel.Atas.TipoAta.ConselhoTurma)

        ' Using disposes the report engine after the export. _pdf keeps its own byte array.
        Using ATA_Report

            ATA_Report.Subreports("CR_OrdemTrabalhos.rpt").Database.Tables(0).SetDataSource(DT_OrdemT)
            ATA_Report.Subreports("CR_AsuntosTratadosDeliberados.rpt").Database.Tables(0).SetDataSource(AssuntosTratadosTable)
            If TextoAtaNovaFolha = True Then
                ATA_Report.Subreports("P050b_DisciplinasSubReport.rpt").Database.Tables(0).SetDataSource(DT)
            Else
                ATA_Report.Database.Tables(0).SetDataSource(DT)
            End If

            RedimensionaPictureBoxsSubReports(ATA_Report)
            ' CrDs is the resized logo table returned for the school's report logos. It feeds both
            ' the header and the footer subreports.
            Dim CrDs = RedimensionaLogosSubReportsProfissional(ATA_Report, App.Escola_Profissional.LogotiposRelatoriosDataTable, DefaultPictureBoxHeight, DefaultPictureBoxWidth, DefaultPictureBoxHeightPOPH, DefaultPictureBoxWidthPOPH)
            ATA_Report.Subreports("Sub_cabecalho_A4_vertical_simples.rpt").Database.Tables(0).SetDataSource(CrDs)

            ' Crystal string formulas need single quotes around the text. School and company names
            ' pass through FazTexto first.
            ATA_Report.Subreports("Sub_cabecalho_A4_vertical_simples.rpt").DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(App.Escola_Profissional.NomeImpressao) & "'"
            ATA_Report.Subreports("Sub_rodape_A4_vertical.rpt").Database.Tables(0).SetDataSource(CrDs)
            ATA_Report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & Sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            ATA_Report.DataDefinition.FormulaFields("NomeCurso").Text = String.Join(ControlChars.NewLine, Cursos).ToCrystal(True)
            ATA_Report.DataDefinition.FormulaFields("Periodo").Text = periodo.ToCrystal(True)
            ATA_Report.DataDefinition.FormulaFields("Turma").Text = String.Join(", ", TurmaCurso).ToCrystal(True)
            ATA_Report.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & App.Escola.TipoOrgaoGestao & "'"

            ATA_Report.DataDefinition.FormulaFields("Anexos").Text = String.Join(Environment.NewLine, anexos).ToCrystal(True)
            ATA_Report.DataDefinition.FormulaFields("TituloEquipaPedagogica").Text = P050.GetTextoTituloAta(Sessao.AnoLectivoProfissional.AnoLectivoInteiro,
                                                                                    ATA)
            ATA_Report.DataDefinition.FormulaFields("Numero").Text = nActa.ToCrystal(True)

            If TextoAtaNovaFolha = True Then
                ' SemDisciplinas is set only for the separate-page layout, and is True when no
                ' disciplines were chosen.
                ATA_Report.DataDefinition.FormulaFields("SemDisciplinas").Text = (Not lIdDisciplinas.Any()).ToString
            End If

            ATA_Report.Subreports("Sub_rodape_A4_vertical.rpt").DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P050b'"
            ATA_Report.Subreports("Sub_rodape_A4_vertical.rpt").DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(App.Config_profissional.LicenciadoNosRelatorios) & "'"
            ATA_Report.Subreports("Sub_rodape_A4_vertical.rpt").DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(App.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Concatenating with "" turns the values into the text form that the formula expects.
            ATA_Report.Subreports("Sub_rodape_A4_vertical.rpt").DataDefinition.FormulaFields("MostraLicenciamento").Text = App.Config_profissional.MostraLicencaNosRelatorios & ""
            ATA_Report.Subreports("Sub_rodape_A4_vertical.rpt").DataDefinition.FormulaFields("MostraDataImpressao").Text = (Not NaoImprimeData) & ""

            If BExportaWord Then
                ' The bytes are stored in _pdf before delivery, so the PDF property returns them
                ' whichever delivery path is taken.
                _pdf = ATA_Report.ExportToStream(DownloadContentType.Word.ToCrystalFormat).ToByteArray
                If _send Then SendFile(_pdf, "Ata.doc", DownloadContentType.Word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ata", ".doc", DownloadContentType.Word))
            Else
                _pdf = ATA_Report.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
                If _send Then Me.SendFile(_pdf, "Ata.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ata", ".pdf", DownloadContentType.Pdf))
            End If
        End Using
        Me.Cursor = Cursors.Default
    End Sub

End Class
