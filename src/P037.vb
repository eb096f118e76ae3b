' Builds the annual absences map of the session class ("Mapa de Faltas Anual - Alunos"). Print
' fills a dialog with the school year's dates. The dialog passes back the absence types, an
' optional date range and an Excel flag to GeraMapa. GeraMapa lists the class disciplines and
' calls GetDatas. If more than three dates come back, it builds the data with the V2 method and
' renders it with Telerik, one page per block of ten disciplines, all published together.
' Otherwise it fills an A3 landscape Crystal report and sends or publishes it according to _send.
' _tipo and _extensao are set by GeraMapa and read by both output paths.
Imports InovarProfissionalDAL.DAL
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports CrystalDecisions.Shared
Imports InovarMais.Reporting
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.Profissional
Imports InovarServices.EnsinoBasico
Imports Relatorios.Profissional

Public Class P037
    Inherits ButtonReport_Profissional

    Implements IAmReportButton

    ''' <summary>
    ''' NomeOriginalBotao is set first because the certificate-name lookup needs it.
    ''' </summary>
    Public Sub New(nomeMenu As String)

        'As primeiras Colunas do Botão no Certificado
        NomeOriginalBotao = "P037"

        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao) '"Mapa de Faltas Anual - Alunos"
        ButtonToolTip = "Mapa de Faltas Anual - Alunos"

        SetActionToPrintClick(AddressOf [Print])
    End Sub

#Region " Interface "

    Private _send As Boolean = True

    ''' <summary>
    ''' Stores the send flag, which both the Telerik and the Crystal path read, then opens the dialog.
    ''' </summary>
    Public Sub [Print](send As Boolean) Implements IAmReportButton.Print
        _send = send
        [Print]()
    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is False, so the host supplies nothing extra.
    ''' </summary>
    ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retVal = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each en As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                retVal(en) = False
            Next

            Return retVal
        End Get
    End Property

    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    Private _pdf As Byte()

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Set at the start of each GeraMapa run: WordInFrame with ".docx" by default, and Excel with
    ''' ".xlsx" when ExpExcel is set.
    ''' </summary>
    Private _tipo As DownloadContentType
    Private _extensao = "" ' ".docx" ou ".xlsx"

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    Private Sub [Print]()
        Dim sess = SessionHelper.GetFromSession()

        Dim form As New JEscolherTipoFaltasP037
        ' The dialog is limited to the period from the start of the first period to the end of the
        ' third period of the session year.
        form.PopulateForm(sess.AnoLectivoProfissional.AnoLectivoInicio1Periodo.Date, sess.AnoLectivoProfissional.AnoLectivoFim3Periodo.Date)
        form.PodeImprimir = AddressOf GeraMapa

        form.ShowDialog()

    End Sub

    ''' <summary>
    ''' ListaFaltas, EntreDatas and the dates go to the data builders unchanged. ExpExcel picks the
    ''' output format for both the Telerik and the Crystal paths.
    ''' </summary>
    Private Sub GeraMapa(ListaFaltas As List(Of Integer), EntreDatas As Boolean, DataInicio As Date, DataFim As Date, ExpExcel As Boolean)
        Cursor = Cursors.WaitCursor

        'Obtem Variáveis de Sessão e Aplicação:
        Dim SessionVars = SessionHelper.GetFromSession()
        Dim AppVars = ApplicationHelper.GetFromApplication()

        'Obtem dados para o Relatório:
        Dim DT As New DataTable
        Dim IDTurma = SessionVars.Report.FK_Turma
        Dim NomeTurma As String = SessionVars.Report.Nome_Turma
        Dim OrdemNaturalModulos As Boolean = AppVars.Config_profissional.SumariosPorHoraInicioFim

        _tipo = DownloadContentType.WordInFrame
        _extensao = ".docx"
        If ExpExcel Then
            _tipo = DownloadContentType.Excel
            _extensao = ".xlsx"
        End If

        ' Each entry is "id#abbreviation", and later code splits on "#" to read the name.
        Dim ListaDisciplinas As New List(Of String)
        For Each itm In ServicoTurma.DaListaDisciplinasTurma(IDTurma, 1, False)
            ListaDisciplinas.Add(itm.Pk_Disciplina & "#" & itm.NomeAbreviado)
        Next
        ' Pads the list to 21 entries with "0#" placeholders. With 7 disciplines, c runs 7 to 20
        ' and adds 14. The Crystal loop needs 15 entries and the Telerik pages need 10 per page. A
        ' class with 21 or more disciplines gets no padding.
        For c = ListaDisciplinas.Count To 20
            ListaDisciplinas.Add("0#")
        Next

        ' Item2 holds the dates, whose count picks the builder and the output path; Item1, the
        ' organisation type, later sets IsClassica.
        Dim tpDsgOrg = InovarServices.Profissional.P037.GetDatas(IDTurma)
        Dim usaMaisDoQueTresDatas = tpDsgOrg.Item2.Count > 3
        If usaMaisDoQueTresDatas Then

            DT = InovarServices.Profissional.P037.ImprimirMapaFaltasAnual_V2(ListaDisciplinas, IDTurma, ListaFaltas, OrdemNaturalModulos, EntreDatas, DataInicio, DataFim, tpDsgOrg)

        Else

            DT = InovarServices.Profissional.P037.ImprimirMapaFaltasAnual(ListaDisciplinas, IDTurma, ListaFaltas, OrdemNaturalModulos, EntreDatas, DataInicio, DataFim, tpDsgOrg)

        End If

        ' An empty table restores the cursor and warns; nothing is published and _pdf is not
        ' changed.
        If DT.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem faltas para Imprimir", "Impressões")
            Exit Sub
        End If
        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Dim NomeAnoTurma As String = SessionVars.ReportProfissional.NomeAnoDoProfissional & " " & NomeTurma
        Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)

        If usaMaisDoQueTresDatas Then

            ' At most two pages of ten disciplines are produced, so only the first 20 entries are
            ' ever shown.
            For index As Integer = 1 To 2

                Dim ListaPdf10 = ListaDisciplinas.Take(10).ToList

                ' A placeholder in first position means no real disciplines are left. With 7
                ' disciplines, page 1 shows 7 names plus 3 blanks, and the second pass stops here.
                If ListaPdf10(0) = "0#" Then
                    Exit For
                End If

                ' Each page starts from a fresh copy of the full table, so removing columns for
                ' page 2 leaves DT intact.
                Dim DataTablePdf10 As DataTable = DT.Copy

                ' For page 2, the 50 columns of disciplines 1–10 are removed. The next 50 columns
                ' from index 1 are then renamed to the page-one names, so the Telerik report,
                ' which reads columns 1–10, shows disciplines 11–20. This relies on column 0 not
                ' being a discipline column and on the discipline columns following it in order.
                If index <> 1 Then
                    For c1 = 1 To 10
                        DataTablePdf10.Columns.Remove("PrimeiroPeriodo" & c1)
                        DataTablePdf10.Columns.Remove("SegundoPeriodo" & c1)
                        DataTablePdf10.Columns.Remove("TerceiroPeriodo" & c1)
                        DataTablePdf10.Columns.Remove("QuartoPeriodo" & c1)
                        DataTablePdf10.Columns.Remove("Total" & c1)
                    Next

                    DataTablePdf10.AcceptChanges()

                    Dim indx = 0
                    For c1 = 1 To 10
                        DataTablePdf10.Columns(indx + 1).ColumnName = "PrimeiroPeriodo" & c1
                        DataTablePdf10.Columns(indx + 2).ColumnName = "SegundoPeriodo" & c1
                        DataTablePdf10.Columns(indx + 3).ColumnName = "TerceiroPeriodo" & c1
                        DataTablePdf10.Columns(indx + 4).ColumnName = "QuartoPeriodo" & c1
                        DataTablePdf10.Columns(indx + 5).ColumnName = "Total" & c1
                        indx = indx + 5
                    Next

                    DataTablePdf10.AcceptChanges()
                End If

                ' Each call only adds a page; nothing is sent until the publish after the loop.
                GeraTelerik(NomeCurso, NomeAnoTurma, AnoInicioFim, SessionVars.AnoLectivoProfissional.AnoLectivoTexto, ListaPdf10, DataTablePdf10, EntreDatas, DataInicio, DataFim, ExpExcel)

                ' Dropping the ten shown entries makes the next Take(10) return disciplines 11–20;
                ' with 21 padded entries, one placeholder is left after two passes.
                ListaDisciplinas.RemoveRange(0, 10)

            Next

            ' All pages added by GeraTelerik are published together. The Crystal path sets _pdf
            ' only when not sending.
            _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)

        Else

            Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

            ' The OrdemNaturalModulos value, read from SumariosPorHoraInicioFim, chooses between
            ' the two Crystal layouts.
            If Not OrdemNaturalModulos Then
                rpt = New P37_Mapa_Faltas_Anual
            Else
                rpt = New P37_MapaFaltasAnualSemTempo
            End If

            ' Using disposes whichever layout was created, after the export.
            Using rpt

                rpt.PrintOptions.PaperSize = PaperSize.PaperA3
                rpt.PrintOptions.PaperOrientation = PaperOrientation.LandScape

                rpt.Database.Tables(0).SetDataSource(DT)
                rpt.Subreports(0).Database.Tables(0).SetDataSource(AppVars.Escola_Profissional.LogotiposRelatoriosDataTable)
                rpt.Subreports(1).Database.Tables(0).SetDataSource(AppVars.Escola_Profissional.LogotiposRelatoriosDataTable)

                rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(AppVars.Escola_Profissional.NomeImpressao) & "'"
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
                rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFim & "'"
                rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeAnoTurma) & "'"

                rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionVars.AnoLectivoProfissional.AnoLectivoTexto & "'"

                ' Without a date range, the Titulo formula keeps the report's own text.
                If EntreDatas Then
                    rpt.DataDefinition.FormulaFields("Titulo").Text = "'" & "Mapa de Faltas entre " & DataInicio.To_ddmmyyyy_ZeroPadded & " e " & DataFim.To_ddmmyyyy_ZeroPadded & " - " & "'"
                End If

                ' Fills Disc1 to Disc15 from the first 15 entries; placeholders give an empty name
                ' because "0#" splits into "0" and "".
                For c = 0 To 14
                    Dim dd = Split(ListaDisciplinas(c), "#")
                    rpt.DataDefinition.FormulaFields("Disc" & c + 1 & "").Text = "'" & UtilsProfissional.FazTexto(dd(1)) & "'"
                Next
                rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P037'"
                rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(AppVars.Config_profissional.LicenciadoNosRelatorios) & "'"
                rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(AppVars.Config_profissional.NomeEmpresaNosRelatorios) & "'"
                rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = AppVars.Config_profissional.MostraLicencaNosRelatorios & ""

                ' CStr turns the comparison into "True" or "False": True unless the organisation
                ' type is DSGOrganizacaoAssitidaModular.
                rpt.DataDefinition.FormulaFields("IsClassica").Text = CStr(Not (tpDsgOrg.Item1 = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.DSGOrganizacaoAssitidaModular))

                ' When sending, Crystal output goes straight to the browser, as .xls for Excel and
                ' as PDF otherwise; when not sending, the exported bytes are kept in _pdf and
                ' handed to the host.
                If Not _send Then
                    _pdf = rpt.ExportToStream(_tipo.ToCrystalFormat).ToByteArray
                    Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Anual", If(ExpExcel, ".xls", ".pdf"), _tipo))
                ElseIf ExpExcel Then
                    SendFile(rpt.ExportToStream(DownloadContentType.Excel.ToCrystalFormat), "Mapa_Faltas_Anual.xls", DownloadContentType.Excel)
                Else
                    SendFile(rpt.ExportToStream(DownloadContentType.WordInFrame.ToCrystalFormat), "Mapa_Faltas_Anual.pdf", DownloadContentType.WordInFrame)
                End If

            End Using

        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds one Telerik page: the header goes into the constructor and the first ten names become
    ''' column headings. The table rows become typed Dados items, and the exported bytes are added
    ''' as a page. ListaDisciplinas must hold at least ten entries.
    ''' </summary>
    Private Sub GeraTelerik(NomeCurso As String, NomeTurma As String, AnoInicioFim As String, AnoLectivoTexto As String,
                            ListaDisciplinas As List(Of String), DT As DataTable, EntreDatas As Boolean, DataInicio As Date, DataFim As Date, ExpExcel As Boolean)

        Dim ServicoUtil As New InovarServices.GLOBAL_.UtilService()

        Cursor = Cursors.WaitCursor

        'Cabeçalho:
        '----------

        Dim cnstr As New Relatorios.Profissional.P37.Construtor

        cnstr.NomeCurso = NomeCurso
        cnstr.AnoInicioFim = AnoInicioFim
        cnstr.NomeTurma = NomeTurma
        cnstr.AnoLetivo = AnoLectivoTexto
        cnstr.NomeMod = "Mod. P037"

        ' Without a date range, cnstr.Titulo is left unset.
        If EntreDatas Then
            cnstr.Titulo = "Mapa de Faltas entre " & DataInicio.To_ddmmyyyy_ZeroPadded & " e " & DataFim.To_ddmmyyyy_ZeroPadded & " - Alunos"
        End If

        'Nome das Disciplinas:
        Dim ListaNomeDisciplinas = New List(Of String)
        For c = 0 To 9
            Dim dd = Split(ListaDisciplinas(c), "#")
            ListaNomeDisciplinas.Add(dd(1))
        Next
        Dim nomdisc As New Relatorios.Profissional.P37.NomeDisciplina

        nomdisc.Disc1 = ListaNomeDisciplinas(0)
        nomdisc.Disc2 = ListaNomeDisciplinas(1)
        nomdisc.Disc3 = ListaNomeDisciplinas(2)
        nomdisc.Disc4 = ListaNomeDisciplinas(3)
        nomdisc.Disc5 = ListaNomeDisciplinas(4)
        nomdisc.Disc6 = ListaNomeDisciplinas(5)
        nomdisc.Disc7 = ListaNomeDisciplinas(6)
        nomdisc.Disc8 = ListaNomeDisciplinas(7)
        nomdisc.Disc9 = ListaNomeDisciplinas(8)
        nomdisc.Disc10 = ListaNomeDisciplinas(9)

        'Dados Mapa:
        '-----------

        Dim ListaDados = DT.ToTypedList(Of Relatorios.Profissional.P37.Formula.Dados)()

        'Construtor:
        '-----------

        Dim rpt = New Relatorios.Profissional.P37(cnstr)

        Dim parms = New Relatorios.Profissional.P37.Formula

        parms.ListaDados = ListaDados
        rpt.AddSource(parms)

        rpt.SetCabecalhoDaTabela(nomdisc)

        ' Excel exports use the Excel 97 format and everything else uses PDF; the footer flag is
        ' always False here.
        If ExpExcel Then
            AddPage_2(rpt, DownloadContentType.Excel, False)
        Else
            AddPage_2(rpt, DownloadContentType.WordInFrame, False)
        End If


    End Sub

    ''' <summary>
    ''' The page bytes are accumulated through AddPage until a later Publish call.
    ''' </summary>
    Private Sub AddPage_2(rpt As Telerik.Reporting.Report, format As DownloadContentType, Optional comRodape As Boolean = False)
        AddPage(Export_2(rpt, format, comRodape))
    End Sub

    ''' <summary>
    ''' WordInFrame maps to PDF, Word to Word 2007 and Excel to Excel 97 with the footer option; any
    ''' other format gives Nothing.
    ''' </summary>
    Private Function Export_2(rpt As Telerik.Reporting.Report, format As DownloadContentType, Optional comRodape As Boolean = False) As Byte()
        Dim bytes As Byte()

        If format = DownloadContentType.WordInFrame Then
            bytes = rpt.ToPDF()
        ElseIf format = DownloadContentType.Word Then
            bytes = rpt.ToWord2007()
        ElseIf format = DownloadContentType.Excel Then
            bytes = rpt.ToExcel97(comRodape)
        Else
            bytes = Nothing
        End If

        Return bytes
    End Function

    ''' <summary>
    ''' Passes send, format and extension on to Publish, with empty strings and False for its other
    ''' arguments, and returns what Publish returns.
    ''' </summary>
    Private Function PublishWithFileName(send As Boolean, format As DownloadContentType, extension As String, fileName As String, Optional folhaEmBrancoParaSeparar As Boolean = False) As Byte()
        Return Publish(send, format, extension, "", False, "")
    End Function


End Class
