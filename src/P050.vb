' Builds the printable minutes of a class meeting in three ways. The button path opens a selection
' dialog whose print callback is ImprimeActa, which fills a Crystal Reports document and exports
' it as Word or PDF. The shared GetAllAtasDaTurma instead builds a Telerik ReportBook with one
' subreport page per minutes record linked to a class. GetTextoTituloAta composes the opening
' sentence used by the Crystal path. The _send flag is the state shared between Print(send) and
' ImprimeActa: it decides whether the exported bytes go straight to the client or are published on
' the bus.
Imports EnsinoBasico.EB205
Imports System.Diagnostics.CodeAnalysis
Imports Gizmox.WebGUI.Forms
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core.IEnumerable
Imports InovarMais.Core.Patterns
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Standalone
Imports InovarMais.Reporting
Imports InovarMais.Core.Extensions.Common
Imports InovarMais.Core.Extensions.Data
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.Profissional
Imports Relatorios.Alunos
Imports Relatorios.Profissional
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Public Class P050
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Set by Print(send) only for the length of one call and reset to True afterwards, so button
    ''' clicks always send the file directly.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Returns the bytes of the last export, whether Word or PDF, held in the backing field _pdf
    ''' that ImprimeActa assigns; it is Nothing until an export has run.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Dim servicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    ''' <summary>
    ''' Instance service used inside ImprimeActa's class loop; the shared GetAllAtasDaTurma cannot
    ''' reach it and creates its own.
    ''' </summary>
    Dim ServicoCurso As New CursoService
    Dim ServicoUtil As New InovarProfissionalDAL.DAL.UtilService

    Sub New(ByVal nomeMenu As String)

        NomeOriginalBotao = "P050"
        ' The label comes from EscolaService using the menu name and the fixed code "P050", which
        ' is also stored as the original button name.
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P050")
        ButtonToolTip = "Ata de reunião de conselho de turma"
        ' Registers the parameterless Print, so clicks run with _send left at True.
        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' ImprimeActa reads _send when the dialog invokes it through PodeImprimir, so the flag
        ' must be set before Print() and restored after it.
        _send = send
        Print()
        _send = True
    End Sub

    Public Overridable ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the NES level is offered for this report.
            Return {NivelEnsino.NES}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value maps to False, so callers supply no pre-gathered data;
            ' ImprimeActa loads everything itself from the session and the database.
            Dim lista As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                lista(value) = False
            Next
            Return lista
        End Get
    End Property
    Private Sub Print()

        Using dadosAEscolher As New JEscolherDadosP050
            ' The callback is assigned before PopulateForm and ShowDialog so the form can print as
            ' soon as it is shown; the Using block disposes the form afterwards.
            dadosAEscolher.PodeImprimir = AddressOf ImprimeActa
            dadosAEscolher.PopulateForm()
            DirectCast(dadosAEscolher, Form).ShowDialog()
        End Using


    End Sub

    Private Sub ImprimeActa(ByVal TipoImp As DownloadContentType,
                            ByVal TextoAtaNovaFolha As Boolean,
                            ByVal NaoImprimeData As Boolean,
                            ByVal ColocaNumeracaoOrdemTrabalhos As Boolean,
                            ByVal incluirAnexos As Boolean,
                            ByVal lIdDisciplinas As List(Of Integer),
                            ByVal nomeReduzido As Boolean)
        Cursor = Cursors.WaitCursor
        Dim sessHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Dim ehWord As Boolean = TipoImp = DownloadContentType.WordDocument
        Dim mostraData As Boolean = Not NaoImprimeData
        Dim NumeroOT As Boolean = ColocaNumeracaoOrdemTrabalhos

        ' The minutes id comes from session state rather than from the parameters; 0 means nothing
        ' was selected, so a warning is shown and no report is built.
        Dim idActa As Integer = sessHelper.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDT
        If idActa = 0 Then
            Cursor = Cursors.Default
            MyMsg.W("Não selecionou a ata para impressão.", "Impressões")
            Exit Sub
        End If

        ' The agenda is numbered only when ColocaNumeracaoOrdemTrabalhos is set; the main data is
        ' filtered by the chosen subject ids and the short-name option.
        Dim dtOrdemTrabalhos As DataTable = P50eP50b.GetOrdemTrabalhosAtaDT(idActa, NumeroOT)
        Dim DtData As DataTable = P50eP50b.ImprimirActasDT(idActa, True, lIdDisciplinas, nomeReduzido)
        ' A one-column table that CheckTamanhoTextoAta fills from the raw minutes text; it feeds
        ' the discussed-subjects subreport.
        Dim lTextoAta As DataTable = New DataTable
        lTextoAta.Columns.Add("AssuntosTratadosActa", GetType(String))
        lTextoAta.AcceptChanges()
        Dim ata As EquipaPedagogicaActa = New EquipaPedagogicaActa(idActa)

        ' Example: Numero 3 gives "3ª"; a null number gives an empty string.
        Dim numeroStr As String = If(ata.Numero Is Nothing, "", ata.Numero & "ª")

        Dim textoAtaOriginal As String = ata.Acta

        Dim servicoImpressoes As New ImpressoesServiceNew
        servicoImpressoes.CheckTamanhoTextoAta(textoAtaOriginal, lTextoAta)

        ' Each class linked to the minutes adds its name to lstTurmas and "name - course" to
        ' lstCursos, in load order. For example, class 12A in course X adds "12A" and "12A - X".
        Dim lijstTurmasIds As EquipaPedagogicaActasTurmaCollection = New EquipaPedagogicaActasTurmaCollection().Where(EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, idActa).Load()
        Dim turmasIds As List(Of Integer) = lijstTurmasIds.Select(Function(x) x.Fk_Turma).ToList
        Dim lstTurmas As List(Of String) = New List(Of String)
        Dim lstCursos As List(Of String) = New List(Of String)
        turmasIds.ForEach(Sub(x)
                              Dim nome As String = New InovarProfissionalDAL.DAL.TurmaService().DaNomeDaTurma(x, False)
                              lstTurmas.Add(nome)
                              lstCursos.Add(nome & " - " & ServicoCurso.DaNomeCursoPelaTurma(x))

                          End Sub)

        Dim lDocSumario As New List(Of String)
        ' Attachment descriptions are gathered only on request; otherwise the Anexos formula
        ' receives an empty joined string.
        If incluirAnexos Then
            Dim ServicoImagens As New InovarProfissionalDAL.DAL.ImagensService
            For Each docSum As InovarProfissionalDAL.DALDTOs.DTODocumentosSumario In ServicoImagens.DaListaDocumentosAtas(idActa, True)
                lDocSumario.Add(docSum.Descricao_Documento)
            Next
        End If

        Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument
        ' The chosen layout decides whether the minutes text starts on its own page; both layouts
        ' are filled by the same code below.
        If TextoAtaNovaFolha Then
            rpt = New P050_Acta_Com_Pagina_Ass_Prof_PAlunos
        Else
            rpt = New P050_Acta_PAlunos
        End If
        ' turmasIds.First requires at least one linked class, because First on an empty list
        ' throws.
        Dim per As String = SemestresReportsHelper.GetNomePeriodoOuMomentoAtas_NAO_USAR_COM_PROGRESSBARD(turmasIds.First, ata.Data, AppItem.ProfissionalSec, ata.Pk_EquipaPedagogicaActas, Atas.TipoAta.ConselhoTurma)
        Using rpt
            rpt.Subreports("CR_OrdemTrabalhos.rpt").Database.Tables(0).SetDataSource(dtOrdemTrabalhos)
            rpt.Subreports("CR_AsuntosTratadosDeliberados.rpt").Database.Tables(0).SetDataSource(lTextoAta)
            Dim dadosGeral As DataTable = appHelper.Escola_Profissional.LogotiposRelatoriosDataTable
            ' For the one school matched by NIF, the picture boxes and logos are resized, and the
            ' resized logo table replaces the default one for subreports 2 and 3.
            If EnsinoBasico.Vars.SingularCases.IsMELVAREN(appHelper.Escola.NIF) Then
                RedimensionaPictureBoxsSubReports(rpt)
                dadosGeral = RedimensionaLogosSubReportsProfissional(rpt, appHelper.Escola_Profissional.LogotiposRelatoriosDataTable, DefaultPictureBoxHeight, DefaultPictureBoxWidth, DefaultPictureBoxHeightPOPH, DefaultPictureBoxWidthPOPH)
            End If
            rpt.Database.Tables(0).SetDataSource(DtData)

            ' Subreports 2 and 3 are addressed by index. Index 2 carries the school name and index
            ' 3 carries the footer formulas, so the subreport order in both .rpt layouts must
            ' match these positions.
            rpt.Subreports(2).Database.Tables(0).SetDataSource(dadosGeral)
            rpt.Subreports(3).Database.Tables(0).SetDataSource(dadosGeral)

            ' Crystal formula text must be a literal. Values are either wrapped in single quotes
            ' here or passed through ToCrystal(True).
            rpt.Subreports(2).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(appHelper.Escola_Profissional.NomeImpressao) & "'"
            rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & sessHelper.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rpt.DataDefinition.FormulaFields("NomeCurso").Text = String.Join(vbCrLf, lstCursos).ToCrystal(True)
            rpt.DataDefinition.FormulaFields("Periodo").Text = per.ToCrystal(True)
            rpt.DataDefinition.FormulaFields("Turma").Text = String.Join(", ", lstTurmas).ToCrystal(True)
            rpt.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & appHelper.Escola.TipoOrgaoGestao & "'"
            rpt.DataDefinition.FormulaFields("Anexos").Text = String.Join(Environment.NewLine, lDocSumario).ToCrystal(True)
            rpt.DataDefinition.FormulaFields("TituloEquipaPedagogica").Text = GetTextoTituloAta(sessHelper.AnoLectivoProfissional.AnoLectivoInteiro, ata)
            rpt.DataDefinition.FormulaFields("Numero").Text = numeroStr.ToCrystal(True)
            rpt.Subreports(3).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P050'"
            rpt.Subreports(3).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(appHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            rpt.Subreports(3).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(appHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' CStr of a Boolean yields "True" or "False", which the formula reads as a Boolean
            ' literal.
            rpt.Subreports(3).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(appHelper.Config_profissional.MostraLicencaNosRelatorios)
            rpt.Subreports(3).DataDefinition.FormulaFields("MostraDataImpressao").Text = CStr(mostraData)

            ' Both branches keep the bytes in _pdf for the PDF property; only the format, the file
            ' extension and the delivery (SendFile or Bus.Publish) differ.
            If ehWord Then
                _pdf = rpt.ExportToStream(DownloadContentType.WordDocument.ToCrystalFormat).ToByteArray
                If _send Then SendFile(_pdf, "Ata.doc", DownloadContentType.WordDocument) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ata", ".doc", DownloadContentType.WordDocument))
            Else
                _pdf = rpt.ExportToStream(DownloadContentType.PortableDocumentFormat.ToCrystalFormat).ToByteArray
                If _send Then SendFile(_pdf, "Ata.pdf", DownloadContentType.PortableDocumentFormat) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Ata", ".pdf", DownloadContentType.PortableDocumentFormat))
            End If
        End Using
        Cursor = Cursors.Default
    End Sub

    Public Shared Function GetAllAtasDaTurma(ByVal dados As DadosImpressaoEB205,
                                             ByVal titulo As String) As Telerik.Reporting.ReportBook
        ' Each minutes record linked to this class becomes one page. Records with no rows in the
        ' second query, or with no stored row, are skipped, so the book can be empty.
        Dim idTurma As Integer = dados.PkTurma
        Dim turmasActasList As EquipaPedagogicaActasTurmaCollection = New EquipaPedagogicaActasTurmaCollection().Where(EquipaPedagogicaActasTurma.Columns.Fk_Turma, idTurma).Load()

        Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim ServicoCurso As New CursoService
        Dim ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
        Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

        Dim turma As String = ServicoTurma.DaNomeDaTurma(idTurma, False)
        Dim curso = ServicoCurso.DaNomeCursoPelaTurma(idTurma)
        Dim book As New ReportBook()

        For Each act As EquipaPedagogicaActasTurma In turmasActasList
            ' The two calls differ only in the second argument. The first supplies the agenda
            ' list; the second supplies the AssuntosDeliberacoes text in row 0 and the council
            ' member rows.
            Dim ataDT = ServicoImpressoes.ImprimirActas(act.Fk_EquipaPedagogicaActas, True, True, True, True, 0)
            Dim ordemTrabalhoDT = ServicoImpressoes.ImprimirActas(act.Fk_EquipaPedagogicaActas, False, True, True, True, 0)

            ' Skipping empty results guarantees that Rows(0) exists further down.
            If ordemTrabalhoDT.Rows.Count = 0 Then
                Continue For
            End If

            Dim eqp As EquipaPedagogicaActa = New EquipaPedagogicaActa(act.Fk_EquipaPedagogicaActas)
            ' IsNew means no stored record exists for this id, so there is nothing to print.
            If eqp.IsNew Then
                Continue For
            End If


            Dim nomePresidente As String = New Professor(eqp.Fk_Presidente).Nome
            Dim nomeSecretario As String = New Professor(eqp.Fk_Secretario).Nome

            ' The day and year are written out in words and lower-cased in the formula; the month
            ' name comes from DaNomeMes.
            Dim diaEscrito As String = ServicoUtil.PorExtenso2(eqp.Data.Day)
            Dim mesEscrito As String = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(eqp.Data.Month, False, True)
            Dim anoEscrito As String = ServicoUtil.PorExtenso2(eqp.Data.Year)
            Dim horaEscrita As String = Helper.GetHoraEMinutosPorExtenso(eqp.Hora)
            ' The room is appended only when it is neither DBNull, Nothing nor blank. For example,
            ' the hour text becomes "…, na sala 12".
            If eqp.NomeSala IsNot DBNull.Value AndAlso eqp.NomeSala IsNot Nothing AndAlso Trim(eqp.NomeSala) <> "" Then
                horaEscrita = horaEscrita & ", na sala " & eqp.NomeSala
            End If

            Dim lTextoAta As DataTable = New DataTable
            lTextoAta.Columns.Add("AssuntosTratadosActa", GetType(String))
            lTextoAta.AcceptChanges()

            Dim textoAtaOriginal As String = CStr(ordemTrabalhoDT.Rows(0).Item("AssuntosDeliberacoes"))
            Dim servicoImpressoesNew As New ImpressoesServiceNew
            servicoImpressoesNew.CheckTamanhoTextoAta(textoAtaOriginal, lTextoAta)

            ' Picks the first period tuple whose Item1–Item2 range contains the meeting date and
            ' uses Item3 as its label; with no match the label stays empty.
            Dim periodoSelecionado = dados.LPeriodos.FirstOrDefault(Function(x) eqp.Data.IsBetween(x.Item1, x.Item2))
            Dim periodoText As String = ""

            If periodoSelecionado IsNot Nothing Then
                periodoText = periodoSelecionado.Item3
            End If

            Dim subReport = New Subreport_EB111_111b(dados.dadosEB205, dados.IsProfissional,
                                                     titulo, periodoText, "", "")
            ' ToTypedList maps the agenda rows onto OrdemTrabalho objects for the formula.
            Dim listaOT As List(Of EB111_111b.Formula.OrdemTrabalho) = ataDT.ToTypedList(Of EB111_111b.Formula.OrdemTrabalho)()

            ' Only the first row of the split minutes text reaches AssuntosTratados, through
            ' FirstOrDefault. CargoDireccao and NAta stay empty and EmduasPaginas is False.
            Dim formula = New EB111_111b.Formula() With {
                .Ano = anoEscrito.ToLower,
                .AnoLetivo = dados.AnoLetivoTexto,
                .AssuntosTratados = lTextoAta.ToTypedList(Of AssuntosTratadosDeliberados.Formula)().Select(Function(x) x.AssuntosTratadosActa).FirstOrDefault(),
                .CargoDireccao = "",
                .DiadoMes = diaEscrito.ToLower,
                .EmduasPaginas = False,
                .HoraAta = horaEscrita,
                .Mes = mesEscrito,
                .NAta = "",
                .NomeCurso = dados.NomeCurso,
                .NomeEscola = dados.NomeEscola,
                .Periodo = periodoText,
                .PresidenteEscola = nomePresidente,
                .Secretario = nomeSecretario,
                .Turma = dados.dadosEB205.NomeDaTurma,
                .ListaOT = listaOT,
                .ListaMembrosConselhoTurma = ordemTrabalhoDT.ToTypedList(Of EB111_111b.Formula.MembroCT)()
            }

            ' The formula is applied before the page is added, so every page carries its own
            ' meeting's values.
            subReport.SetToReport(formula)
            book.AddPage(subReport)
        Next
        Return book
    End Function


    Public Shared Function GetTextoTituloAta(ByVal anoletivo As Integer, ByVal ata As EquipaPedagogicaActa) As String
        ' The template has six placeholders: day, month, year, hour with room, president and
        ' secretary. The year switches the wording: anoletivo 2023 gives "o Conselho de Turma,
        ' presidido… secretariado", while 2022 or earlier gives "a Equipa Pedagógica, presidida…
        ' secretariada".
        Dim textoo As String = "    Aos {0} dias do mês de {1} do ano de {2}, pelas {3}, reuniu-se "
        If anoletivo > 2022 Then
            textoo &= "o Conselho de Turma, presidido por {4} e secretariado"
        Else
            textoo &= "a Equipa Pedagógica, presidida por {4} e secretariada"
        End If
        textoo &= " por {5}, com a seguinte ordem de trabalhos:"
        Dim servicoUtil As New InovarProfissionalDAL.DAL.UtilService

        ' Day and year are lower-cased here, matching the lower-casing done in GetAllAtasDaTurma.
        Dim textoDia As String = LCase(servicoUtil.PorExtenso2(ata.Data.Day))
        Dim textoMes As String = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(ata.Data.Month, False, True)
        Dim textoAno As String = LCase(servicoUtil.PorExtenso2(ata.Data.Year))
        Dim textoHora As String = Helper.GetHoraEMinutosPorExtenso(ata.Hora)
        ' Unlike the loop above, blank room names are caught with IsNullOrWhiteSpace, which also
        ' covers Nothing.
        If ata.NomeSala IsNot DBNull.Value AndAlso Not String.IsNullOrWhiteSpace(ata.NomeSala) Then
            textoHora += ", na sala " & ata.NomeSala
        End If
        Dim textoPresidente = New Professor(ata.Fk_Presidente).Nome
        Dim textoSecretario = New Professor(ata.Fk_Secretario).Nome

        ' The result is already a Crystal literal through ToCrystal(True), so ImprimeActa assigns
        ' it to the TituloEquipaPedagogica formula without adding quotes.
        Return String.Format(textoo, textoDia, textoMes, textoAno, textoHora, textoPresidente, textoSecretario).ToCrystal(True)
    End Function
End Class
