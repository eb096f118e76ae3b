' Builds the class-council meeting convocation for the minute selected in the session and delivers
' it as a PDF or Word document. A button click runs the parameterless Print, which checks that a
' minute is selected and then opens the pre-print dialog with GeraMapa as its callback. GeraMapa
' loads the agenda, the classes linked to the minute and the minute's other members, and composes
' the convocation sentence from them. It then fills the Crystal report's data sources and formula
' fields and exports the report. The _send flag, set through Print(send), decides whether the
' exported bytes are downloaded or published on the bus, and the bytes stay in _pdf for the PDF
' property.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarServices.CrystalReportsExtensions

Public Class P099
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Read by GeraMapa to choose between SendFile and Bus.Publish; it starts as True, so a plain
    ''' button click sends the file.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds the last exported document, which is PDF or DOC despite the name; it stays Nothing
    ''' until a report has been generated.
    ''' </summary>
    Private _pdf() As Byte
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService


    ''' <summary>
    ''' The short display name comes from EscolaService, using the menu name and the fixed code
    ''' P099; the tooltip doubles as the long report name.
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
    ''' Lets callers generate the report without a download: GeraMapa reads _send when it exports,
    ''' and resetting it to True restores the default for later clicks.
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
    ''' Builds a new dictionary on each read, with every ReportDataNeeded value marked False.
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
    ''' Stops with a warning when no minute is selected (ID 0). Otherwise the cursor is restored
    ''' before the dialog opens, because GeraMapa sets its own wait cursor.
    ''' </summary>
    Private Sub Print()

        Me.Cursor = Cursors.WaitCursor

        If SessionHelper.GetFromSession.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDT = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não selecionou a convocatória para impressão.", "Impressões")
            Exit Sub
        End If

        Me.Cursor = Cursors.Default

        PrePrint.Open(AddressOf GeraMapa, PrePrint.Opcao.PDF_DOC)

    End Sub

    Private Sub GeraMapa(data As PrePrintDTO)

        Me.Cursor = Cursors.WaitCursor

        Dim current As SessionHelper = SessionHelper.GetFromSession()
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim IDActa As Integer

        IDActa = current.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDT

        Dim u As New InovarProfissionalDAL.DAL.UtilService

        ' Agenda items of the minute, bound later to the CR_OrdemTrabalhos subreport.
        Dim dt As DataTable = InovarServices.Profissional.P50eP50b.GetOrdemTrabalhosAtaDT(IDActa, False)

        ' Classes linked to the minute; their names, in load order, form the class list of the
        ' convocation sentence.
        Dim EE_TT_Col As New InovarProfissionalDAL.DAL.EquipaPedagogicaActasTurmaCollection
        EE_TT_Col.Where(InovarProfissionalDAL.DAL.EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, IDActa).Load()
        Dim PKTurmas As List(Of Integer) = EE_TT_Col.Select(Function(x) x.Fk_Turma).ToList()

        Dim mTs As New List(Of String)
        Dim mTs2 As New List(Of String)

        PKTurmas.ForEach(Sub(x)
                             Dim nomeTurma As String = New InovarProfissionalDAL.DAL.TurmaService().DaNomeDaTurma(x, False)
                             mTs.Add(nomeTurma)
                             mTs2.Add(nomeTurma & " - " & ServicoCurso.DaNomeCursoPelaTurma(x))
                         End Sub)

        Dim ActaAtual As InovarProfissionalDAL.DAL.EquipaPedagogicaActa = New InovarProfissionalDAL.DAL.EquipaPedagogicaActa(IDActa)

        Dim diaEscolhido As String = ActaAtual.Data.Day
        Dim mesEscolhido = InovarProfissionalDAL.DAL.UtilService.DaNomeMes(ActaAtual.Data.Month, False, True)
        Dim anoEscolhido As String = ActaAtual.Data.Year
        ' Takes characters 1-2 and 4-5 of Hora, so "09:15" becomes "09:15 horas"; the nested
        ' checks append ", na sala X" only for a non-blank room name.
        Dim Horario As String = Mid(ActaAtual.Hora, 1, 2) & ":" & Mid(ActaAtual.Hora, 4, 2) & " horas"

        If Not ActaAtual.NomeSala Is DBNull.Value Then
            If Not ActaAtual.NomeSala Is Nothing Then
                If Trim(ActaAtual.NomeSala) <> "" Then
                    Horario &= ", na sala " & ActaAtual.NomeSala
                End If
            End If
        End If


        Using cr As New P099_Convocatoria
            cr.Subreports("CR_OrdemTrabalhos.rpt").Database.Tables(0).SetDataSource(dt)

            ' Subreports 1 and 2 are addressed by index and both receive the school logos table;
            ' the formula fields set on them below rely on that same order.
            cr.Subreports(1).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable())
            cr.Subreports(2).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable())

            cr.Subreports(1).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(app.Escola_Profissional.NomeImpressao) & "'"

            ' Other members of the minute; each distinct discipline becomes " o(a) <discipline>"
            ' in the sentence.
            Dim oelem = (New InovarProfissionalDAL.DAL.EquipaPedagogicaActasOutrosElementoCollection).Where(InovarProfissionalDAL.DAL.EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas, ActaAtual.Pk_EquipaPedagogicaActas). _
                Load.
                GetList

            Dim eo = oelem.Select(Function(x) " o(a) " & x.Disciplina).Distinct

            Dim eotodos As List(Of String) = eo.ToList

            ' With more than one entry, a list is split into all-but-last and last so that it
            ' reads "A, B e C". With zero or one entry, the whole list is the first part and the
            ' last part is empty, so no " e " is added.
            Dim eotodos1aF = If(eotodos.Count > 1, eotodos.Take(eotodos.Count - 1), eotodos)
            Dim eotodosUltima = If(eotodos.Count > 1, eotodos.Last(), "")

            Dim eo2aF = If(mTs.Count > 1, mTs.Take(mTs.Count - 1), mTs)
            Dim eo2aFUltima = If(mTs.Count > 1, mTs.Last(), "")

            ' Classes [10A, 10B] and disciplines [Mat, Port] give "do 10A e 10B, o(a) Mat e o(a)
            ' Port para uma reunião...". One class and one discipline give "do 10A, o(a) Mat
            ' para...".
            Dim tt = "Convocam-se os docentes do conselho de turma do " & If(eo2aF.Any, String.Join(", ", eo2aF), "") & If(eo2aFUltima <> "", " e " & eo2aFUltima, "") & If(eotodos1aF.Any(), ", " & String.Join(", ", eotodos1aF), "") & If(eotodosUltima <> "", " e " & eotodosUltima, "") & " para uma reunião a realizar no dia " & ActaAtual.Data.To_ddmmyyyy_ZeroPadded & ", pelas " & Horario & ", com a seguinte ordem de trabalhos:"

            ' Formula fields take Crystal formula text, so plain values are wrapped in single
            ' quotes; tt and TipoOrgaoGestao go through ToCrystal(True) instead.
            cr.DataDefinition.FormulaFields("TipoConvocatoria").Text = "'Reunião de Turma'"
            cr.DataDefinition.FormulaFields("texto").Text = tt.ToCrystal(True)
            cr.DataDefinition.FormulaFields("Freguesia").Text = "'" & UtilsProfissional.FazTexto(app.Escola.LocalidadeImpressao) & "'"
            ' DataPorExtenso is the date of printing, not the meeting date.
            cr.DataDefinition.FormulaFields("DataPorExtenso").Text = "'" & Utils.ConstroiDataExtenso(Now, False) & "'"

            cr.DataDefinition.FormulaFields("CargoDireccao").Text = app.Escola.TipoOrgaoGestao.ToCrystal(True)

            cr.Subreports(2).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P099'"
            cr.Subreports(2).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(app.Config_profissional.LicenciadoNosRelatorios) + "'"
            cr.Subreports(2).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(app.Config_profissional.NomeEmpresaNosRelatorios) & "'"

            ' The If gives an empty formula when the setting converts to Nothing.
            cr.Subreports(2).DataDefinition.FormulaFields("MostraLicenciamento").Text = If(CStr(app.Config_profissional.MostraLicencaNosRelatorios), "")

            ' Any format other than DOC falls through to PDF. In both cases the bytes are kept in
            ' _pdf and then downloaded or published with the session id, according to _send.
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
