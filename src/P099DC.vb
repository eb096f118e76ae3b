' Builds the course-council meeting convocation for the course-direction minute selected in the
' session and delivers it as a PDF or Word document. A button click runs the parameterless Print,
' which requires a selected minute and opens the pre-print dialog with GeraMapa as its callback.
' GeraMapa loads the minute, its agenda and its other members, names the course, and composes the
' sentence listing the disciplines. It then fills the same Crystal report layout used for class
' councils and exports it. The _send flag decides whether the bytes are downloaded or published,
' and _pdf keeps them for the PDF property.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarServices.CrystalReportsExtensions

Public Class P099Dc
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Read by GeraMapa when exporting; True means a download, and False means publishing an
    ''' ImprimeRelatorio message on the bus.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Last exported document, PDF or DOC; it stays Nothing until GeraMapa has run.
    ''' </summary>
    Private _pdf() As Byte
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private sTW As New InovarProfissionalDAL.DAL.TurmaWebService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService


    ''' <summary>
    ''' The report code P099 is shared with the class-council button, so both resolve their display
    ''' name from the same code.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P099"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P099")
        ButtonToolTip = "Convocatória"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Sets the delivery mode for this generation only and restores True so later button clicks
    ''' download again.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

    Public Overridable ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.EnsinoSecundarioRegime_Profissional_DoisSemestre_FicheirosTurmas}
        End Get
    End Property

    ''' <summary>
    ''' Returns a fresh dictionary with every ReportDataNeeded value marked False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim v = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each n As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                v(n) = False
            Next

            Return v
        End Get
    End Property

    ''' <summary>
    ''' Uses the course-direction minute ID (DC), not the class one; ID 0 means nothing is selected,
    ''' so it warns and stops.
    ''' </summary>
    Private Sub Print()

        Me.Cursor = Cursors.WaitCursor

        If SessionHelper.GetFromSession.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDC = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não selecionou a convocatória para impressão.", "Impressões")
            Exit Sub
        End If

        Me.Cursor = Cursors.Default

        PrePrint.Open(AddressOf GeraMapa, PrePrint.Opcao.PDF_DOC)

    End Sub

    Private Sub GeraMapa(ByVal data As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor
        Dim dt As New DataTable
        Dim current As SessionHelper = SessionHelper.GetFromSession()

        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication
        ' The class comes from the general report session, not from the minute, and is passed with
        ' the minute ID to ImprimirActas to get the agenda table.
        Dim IDActa As Integer = current.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDC
        Dim PKTurma As Integer = current.Report.FK_Turma()
        Dim u As New InovarProfissionalDAL.DAL.UtilService

        Dim ActaAtual As InovarProfissionalDAL.DAL.ActasDireccaoCurso = New InovarProfissionalDAL.DAL.ActasDireccaoCurso(IDActa)

        dt = ServicoImpressoes.ImprimirActas(IDActa, True, False, False, False, PKTurma)

        ' The course name is looked up through a class found for the minute's course and then
        ' quoted, so it also appears in quotes inside the sentence.
        Dim CURSO_ As String = "'" & ServicoCurso.DaNomeCursoPelaTurma(sTW.GetPKTurmaPeloCurso(ActaAtual.Fk_Curso)) & "'"
        Dim diaEscolhido As String = ActaAtual.Data.Day
        Dim mesEscolhido = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(ActaAtual.Data.Month, False, True)
        Dim anoEscolhido As String = ActaAtual.Data.Year
        ' Characters 1-2 and 4-5 of Hora form the time, so "14:30" becomes "14:30 horas"; a
        ' non-blank room name is appended after it.
        Dim Horario As String = Mid(ActaAtual.Hora, 1, 2) & ":" & Mid(ActaAtual.Hora, 4, 2) & " horas"

        If ActaAtual.NomeSala IsNot DBNull.Value Then
            If ActaAtual.NomeSala IsNot Nothing Then
                If Trim(ActaAtual.NomeSala) <> "" Then
                    Horario &= ", na sala " & ActaAtual.NomeSala
                End If
            End If
        End If

        Using cr As New P099_Convocatoria

            cr.Subreports("CR_OrdemTrabalhos.rpt").Database.Tables(0).SetDataSource(dt)
            ' Both indexed subreports get the logos table; subreport 1 shows the school name and
            ' subreport 2 the footer fields set below.
            cr.Subreports(1).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable())
            cr.Subreports(2).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable())
            cr.Subreports(1).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(app.Escola_Profissional.NomeImpressao) & "'"

            Dim oelem As List(Of InovarProfissionalDAL.DAL.ActasDireccaoCursoOutrosElemento)

            oelem = (New InovarProfissionalDAL.DAL.ActasDireccaoCursoOutrosElementoCollection).Where(InovarProfissionalDAL.DAL.ActasDireccaoCursoOutrosElemento.Columns.Fk_ActaDireccaoCurso, ActaAtual.Pk_ActaDireccaoCurso). _
                Load.
                GetList

            ' Distinct disciplines of the minute's other members, each prefixed with " o(a) ".
            Dim eo = oelem.Select(Function(x) " o(a) " & x.Disciplina).Distinct

            Dim eotodos As List(Of String) = eo.ToList

            ' Take(Count - 1) yields every discipline but the last, and yields nothing for zero or
            ' one discipline; the last one is taken separately and is empty when there are none.
            Dim eotodos1aF = eotodos.Take(eotodos.Count - 1)
            Dim eotodosUltima = If(eotodos.Any(), eotodos.Last(), "")

            ' For course C and disciplines [Mat, Port, Ing], this reads "de 'C', o(a) Mat, o(a)
            ' Port e o(a) Ing para...". One discipline gives "de 'C' e o(a) Mat", and no members
            ' give no " e ".
            Dim tt = "Convocam-se os docentes do conselho de curso de " & CURSO_ & If(eotodos1aF.Any(), ", " & String.Join(", ", eotodos1aF), "") & If(oelem.Any, " e " & eotodosUltima, "") & " para uma reunião a realizar no dia " & ActaAtual.Data.To_ddmmyyyy_ZeroPadded & ", pelas " & Horario & ", com a seguinte ordem de trabalhos:"

            ' Quoted literals are Crystal string formulas; only the meeting type differs from the
            ' class-council report.
            cr.DataDefinition.FormulaFields("TipoConvocatoria").Text = "'Reunião de Curso'"
            cr.DataDefinition.FormulaFields("texto").Text = tt.ToCrystal(True)
            cr.DataDefinition.FormulaFields("Freguesia").Text = "'" & UtilsProfissional.FazTexto(app.Escola.LocalidadeImpressao) & "'"
            ' The printed date is today's date; the meeting date is already inside tt.
            cr.DataDefinition.FormulaFields("DataPorExtenso").Text = "'" & Utils.ConstroiDataExtenso(Now, False) & "'"
            cr.DataDefinition.FormulaFields("CargoDireccao").Text = app.Escola.TipoOrgaoGestao.ToCrystal(True)

            cr.Subreports(2).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P099'"
            cr.Subreports(2).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(app.Config_profissional.LicenciadoNosRelatorios) + "'"
            cr.Subreports(2).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(app.Config_profissional.NomeEmpresaNosRelatorios) & "'"

            ' An empty formula is used when the license setting converts to Nothing.
            cr.Subreports(2).DataDefinition.FormulaFields("MostraLicenciamento").Text = If(CStr(app.Config_profissional.MostraLicencaNosRelatorios), "")

            ' Anything other than DOC exports as PDF. The bytes are stored in _pdf and then sent
            ' or published according to _send.
            If data.Formato = DownloadContentType.DOC Then
                _pdf = cr.ExportToStream(DownloadContentType.DOC.ToCrystalFormat()).ToByteArray
                If _send Then SendFile(_pdf, "Convocatoria.doc", DownloadContentType.DOC) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Convocatoria", ".doc", DownloadContentType.DOC))
            Else
                _pdf = cr.ExportToStream(DownloadContentType.PDF.ToCrystalFormat()).ToByteArray
                If _send Then SendFile(_pdf, "Convocatoria.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Convocatoria", ".pdf", DownloadContentType.PDF))
            End If

        End Using

        Me.Cursor = Cursors.Default
    End Sub

End Class
