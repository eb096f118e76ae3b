' Builds a call sheet for one recovery-exam slot and delivers it as a PDF or Word file. The
' constructor wires the button click to the private Print. Print fills the JEscolherDadosP079a
' dialog and gives it GeraMapa079 as its callback. On confirmation the dialog passes back the
' chosen day, hour, discipline IDs, discipline name and output format. GeraMapa079 finds the
' active recovery period and joins the slot's teachers and rooms into single strings. It then
' merges data rows for every chosen discipline, fills the Crystal report, and either downloads the
' file or publishes it on the bus, depending on _send.
Imports System.Web
Imports EnsinoBasico.Relatorios
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports InovarProfissionalDAL
Imports InovarServices.EnsinoBasico

Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALProfissional
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DALIDENT
Imports System.Data.SqlClient
Imports i9.Services.Reports
Imports InovarMais.Core.Shared
Imports InovarServices.CrystalReportsExtensions


Public Class P079a
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True sends the finished file to the user with SendFile; False publishes it as an
    ''' ImprimeRelatorio message instead. Only the public Print(send) changes it, and it starts as
    ''' True.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub New(ByVal nomeMenu As String)

        Me.NomeOriginalBotao = "P079a"
        Me.ButtonToolTip = "Pauta de chamada (por disciplina)"
        Dim ServicoEs As New EscolaService
        Me.ButtonText = ServicoEs.DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub
    ''' <summary>
    ''' Sets the delivery mode for this run and puts it back to True once the inner Print returns,
    ''' so plain button clicks always download.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
        _send = True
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
    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so this report asks the caller for none of that
    ''' data.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim resultado As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _needed As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                resultado(_needed) = False
            Next
            Return resultado
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EnsinoProfissional}
        End Get
    End Property

    ''' <summary>
    ''' Holds the bytes of the last export, which are Word bytes when Word was chosen. It stays
    ''' Nothing until a run reaches the export step.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Private Sub Print()
        Dim JEscolherDadosP079 As New JEscolherDadosP079a()
        ' The dialog is filled before the callback is set and before it is shown.
        JEscolherDadosP079.PopulateForm()

        ' The report is built only when the dialog invokes this callback; closing the dialog
        ' without confirming produces nothing.
        JEscolherDadosP079.PodeImprimir = AddressOf GeraMapa079

        JEscolherDadosP079.ShowDialog()

    End Sub
    Private Sub GeraMapa079(ByVal Dia As String, ByVal Hora As String, ByVal LPKDisciplina As List(Of Integer), ByVal NomeDisciplina As String, ByVal ImpWord As Boolean)
        Dim sProv As New ProvasRecuperacaoService
        Dim serImp As New InovarProfissionalDAL.DAL.ImpressoesService

        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Me.Cursor = Cursors.WaitCursor

        ' Only the first selected discipline drives the teacher and room lookups, while the data
        ' rows below cover every ID in the list. An empty list makes this indexer throw.
        Dim FKDisciplina As Integer = LPKDisciplina(0)
        ' The active recovery period for the school and integer school year; its PK is used by
        ' every later query and its name goes on the report.
        Dim DTOEpoca As DTOEpocasRecuperacao = sProv.DaEpocaRecuperacaoActiva(app.Escola.ID, sessao.AnoLectivoProfissional.AnoLectivoInteiro)
        Dim NEpocaRec As String = DTOEpoca.Nome_Epoca

        Dim dicDoc As Dictionary(Of Integer, String) = sProv.GetListaDocentesCalendarioEpocaRecuperacao(DTOEpoca.PK_EpocaRecuperacao, CDateMinha(Dia), Hora, FKDisciplina)
        Dim Lsalas As List(Of String) = sProv.GetListaSalasCalendarioEpocaRecuperacao(DTOEpoca.PK_EpocaRecuperacao, CDateMinha(Dia), Hora, FKDisciplina)

        Dim docResp As String = ""
        Dim Sala As String = ""

        ' Joins teacher names with "; ", so {3:"X", 7:"Y"} gives "X; Y". No teachers leaves an
        ' empty string. Because the check trims docResp, a blank first name is replaced by the
        ' next one rather than kept.
        For Each pk As Integer In dicDoc.Keys
            If Trim(docResp) = "" Then
                docResp = dicDoc.Item(pk)
            Else
                docResp = docResp & "; " & dicDoc.Item(pk)
            End If
        Next
        ' Same joining rule for rooms: ["A1", "B2"] gives "A1; B2", and an empty list leaves Sala
        ' as "".
        For K As Integer = 0 To Lsalas.Count - 1
            If Trim(Sala) = "" Then
                Sala = Lsalas.Item(K)
            Else
                Sala = Sala & "; " & Lsalas.Item(K)
            End If
        Next

        Dim DT As System.Data.DataTable
        DT = New System.Data.DataTable

        ' Merge appends each discipline's rows to DT. The first merge also brings in the schema,
        ' because DT starts with no columns.
        For Each idDisciplina As Integer In LPKDisciplina
            DT.Merge(serImp.ImprimirMapa079a(DTOEpoca.PK_EpocaRecuperacao, idDisciplina, CDateMinha(Dia), Hora, app.Config_profissional.AnoCurricular123, app.Config_profissional.ConfigOrdemNAturalModulos))
        Next

        ' When no discipline has rows, the cursor is restored before the warning and the early
        ' exit; otherwise the wait cursor would stay on.
        If DT.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem registos para imprimir", "Impressões")
            Exit Sub
        End If

        ' Using disposes the report once it has been exported.
        Using objReport As New P079a_Pauta_Chamada_EpocaRecuperacao
            objReport.Database.Tables(0).SetDataSource(DT)

            ' Both subreports read the school's logo table.
            objReport.Subreports(0).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable)
            objReport.Subreports(1).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Formula fields take Crystal formula text, so string values are wrapped in single
            ' quotes. Free-text values pass through FazTexto before they are wrapped.
            objReport.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & FazTexto(app.Escola_Profissional.NomeImpressao) & "'"
            objReport.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            objReport.DataDefinition.FormulaFields.Item("NumEpocaRecuperacao").Text = "'" & NEpocaRec & "'"
            objReport.DataDefinition.FormulaFields.Item("NomeDisciplina").Text = "'" & FazTexto(NomeDisciplina) & "'"
            objReport.DataDefinition.FormulaFields.Item("DocenteResponsavel").Text = "'" & FazTexto(docResp) & "'"
            objReport.DataDefinition.FormulaFields.Item("Data").Text = "'" & Dia & "'"
            objReport.DataDefinition.FormulaFields.Item("Hora").Text = "'" & Hora & "'"
            objReport.DataDefinition.FormulaFields.Item("Sala").Text = "'" & Sala & "'"

            objReport.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P079a'"
            objReport.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & FazTexto(app.Config_profissional.LicenciadoNosRelatorios) & "'"
            objReport.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & app.Config_profissional.NomeEmpresaNosRelatorios & "'"
            ' The Boolean is converted to text without quotes, so Crystal reads it as a boolean
            ' literal rather than a string.
            objReport.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = "" & app.Config_profissional.MostraLicencaNosRelatorios & ""

            ' ImpWord selects Word export. Both branches store the bytes in _pdf, so the PDF
            ' property returns whichever file was produced.
            If ImpWord Then
                _pdf = objReport.ExportToStream(InovarMais.Core.Shared.DownloadContentType.Word.ToCrystalFormat()).ToByteArray
                If _send Then SendFile(_pdf, "Pauta_Chamada_Epoca_Recuperacao.doc", DownloadContentType.Word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Chamada_Epoca_Recuperacao", ".doc", DownloadContentType.Word))
            Else
                _pdf = objReport.ExportToStream(InovarMais.Core.Shared.DownloadContentType.Pdf.ToCrystalFormat()).ToByteArray
                If _send Then SendFile(_pdf, "Pauta_Chamada_Epoca_Recuperacao.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Chamada_Epoca_Recuperacao", ".pdf", DownloadContentType.Pdf))
            End If

        End Using

        ' Restores the cursor after a successful export and delivery.
        Me.Cursor = Cursors.Default
    End Sub
End Class
