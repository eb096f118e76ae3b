' Builds a meal-regime report for a set of school classes and delivers it as a PDF or an XLSX
' file. The button's print action opens a class selection dialog, whose SelecionouTurmas callback
' calls GenerateReport. GenerateReport creates a fresh ImpressaoRefeicoesVM and asks it for a flat
' five-column DataTable. If the table has rows, it is either rendered through a Crystal report or
' renamed and exported to Excel. The _send flag, set by the interface Print overload, decides
' whether the PDF is downloaded or published on the message bus, and the PDF bytes stay in _pdf
' for the PDF property.
Imports System.Collections.Generic
Imports Telerik.Reporting
Imports System.Data
Imports System.Linq
Imports Gizmox.WebGUI.Forms
Imports CrystalDecisions.Shared
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports CrystalDecisions.CrystalReports.Engine


Public Class EB149
Inherits ButtonReport
Implements IAmReportButton

    ''' <summary>
    ''' Starts as True, so click-driven prints download the file; only Print(send) changes it, and
    ''' the value persists for later prints on the same instance.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled only by the PDF path, so it stays Nothing when Excel was chosen or there were no
    ''' rows.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Replaced on every report generation, so no meal data carries over between runs.
    ''' </summary>
    Private vm As ImpressaoRefeicoesVM

#Region "IAmReportButton"

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict = New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every ReportDataNeeded value starts at False and only Aluno is then flagged, so
            ' callers see exactly one required input.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(item) = False
            Next

            dict(ReportDataNeeded.Aluno) = True

            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array, so no teaching level is declared for this report.
            Return New Inovarservices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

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

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Stores the delivery mode before opening the dialog, because GenerateReportPdf reads _send
    ''' only later, when the selection callback fires.
    ''' </summary>
    Public Sub [Print](ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        [Print]()
    End Sub

#End Region

    Public Sub New()
        MyBase.New()

        ButtonText = "EB149"
        ButtonToolTip = "Mapa de regime alimentar"

        ' Clicks go through the parameterless Print, so they use whatever _send currently holds.
        Me.SetActionToPrintClick(AddressOf [Print])

    End Sub

    Private Sub [Print]()

        Dim frmEscolheTurmas As New JEscolheTurmasRegimeAlimentar
        frmEscolheTurmas.PopulateForm()

        ' The callback must be attached before ShowDialog, since GenerateReport runs only when the
        ' dialog reports a selection.
        frmEscolheTurmas.SelecionouTurmas = AddressOf GenerateReport
        frmEscolheTurmas.ShowDialog()

    End Sub

    Private Sub GenerateReport(_retornoParaImpressao As RetornoRegimeAlimentarParaImpressao)

        ' The school year comes from the session, and ImprimirTudo lets the view model fall back
        ' to all classes when the selection is empty.
        vm = New ImpressaoRefeicoesVM(_retornoParaImpressao.lTurmas, SessionHelper.GetFromSession.AnoLectivo.Inteiro, _retornoParaImpressao.ImprimirTudo)

        Dim dt As DataTable = vm.GetTableToPrint

        ' When the table is empty, a warning is shown and nothing is exported, so _pdf keeps its
        ' previous value.
        If dt.Rows.Count = 0 Then
            MyMsg.W("Não existem dados para imprimir.")
            Exit Sub
        End If

        ' Any content type other than Pdf takes the Excel path.
        If _retornoParaImpressao.DownloadContentType = DownloadContentType.Pdf Then
            GenerateReportPdf(dt)
        Else
            GenerateReportExcel(dt)
        End If

    End Sub

    Private Sub GenerateReportPdf(dt As DataTable)

        ' Using disposes the report document after export, even if exporting or sending throws.
        Using rpt As New EB150_Refeicoes

            ' The view model's columns Disc11, Disc12, Num_Proc, Nome and Situacao feed the
            ' report's first table, so renaming them here would break the binding.
            rpt.Database.Tables(0).SetDataSource(dt)

            Dim dtorep As New DTOReport
            ' Subreport 0 receives the header and subreport 1 the footer, following the report
            ' layout's index order.
            dtorep.FillHeader(rpt.Subreports(0))
            rpt.DataDefinition.FormulaFields.Item("AnoLectivo").Text = dtorep.MySession.AnoLectivo.Texto.ToCrystal(True)
            dtorep.FillFooter(rpt.Subreports(1), NomeReduzidoRelatorio)

            _pdf = rpt.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray(8192)
            ' Either streams the file to the user or publishes it with the session id for another
            ' handler to print.
            If _send Then
                SendFile(_pdf, NomeReduzidoRelatorio & ".pdf", DownloadContentType.Pdf)
            Else
                Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, ".pdf", DownloadContentType.Pdf))
            End If

        End Using

    End Sub

    Private Sub GenerateReportExcel(dt As DataTable)

        ' Replaces internal column names with readable headers; this changes the table in place,
        ' which is fine because GetTableToPrint builds a new one on each call.
        dt.Columns("Disc11").ColumnName = "Turma"
        dt.Columns("Disc12").ColumnName = "Proveniência da refeição"
        dt.Columns("Num_Proc").ColumnName = "Processo"
        Dim _XLSX As Byte() = dt.ExportToNewXLSXByteArrayExcel(False, "")
        SendFile(_XLSX, NomeReduzidoRelatorio & ".xlsx", DownloadContentType.Xlsx)

    End Sub

End Class

''' <summary>
''' Loads meal records on the first GetTableToPrint call and keeps them for the instance's lifetime,
''' while the shared helpers build year and class lists without touching instance state.
''' </summary>
Public Class ImpressaoRefeicoesVM

#Region "Atributos"

    Private sRefeicoes As New InovarServices.RefeicoesEscolares.RefeicoesService
    Private ListaRefeicoes As List(Of InovarServices.RefeicoesEscolares.RefeicoesMatricula)
    Private ListaMatriculas As New List(Of Integer)
    ''' <summary>
    ''' Maps an enrolment ID to its process number; an enrolment with no entry here gets no row in
    ''' the printed table.
    ''' </summary>
    Private HashMatriculasProcessos As Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Key ID da Matricula / Value Nome
    ''' </summary>
    Private HashMatriculasNomes As Dictionary(Of Integer, String)

    Private _anoLetivo As Integer
    Private _lTurma As List(Of Integer)
    Private _imprimirTudo As Boolean

#End Region

#Region "Construtor"

    Public Sub New(ByVal lTurmas As List(Of Integer), ByVal anoLetivo As Integer, ByVal imprimirTudo As Boolean)
        _anoLetivo = anoLetivo
        _lTurma = lTurmas
        _imprimirTudo = imprimirTudo
    End Sub

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Guarded by ListaRefeicoes being Nothing, so the service is queried once per instance and
    ''' later calls reuse the loaded lists.
    ''' </summary>
    Private Sub init()

        If ListaRefeicoes Is Nothing Then

            '-- Lista de todas as refeicoes
            ListaRefeicoes = New List(Of RefeicoesEscolares.RefeicoesMatricula)

            ' The fallback to every class of the school applies only when imprimirTudo is set and
            ' the selection is Nothing or empty.
            If _imprimirTudo And (_lTurma Is Nothing OrElse _lTurma.Count = 0) Then
                _lTurma = GetlTurmas()
            End If

            ' For each class, the enrolment IDs are collected and each enrolment's meal record is
            ' appended, giving one record per enrolment returned for that class.
            For Each _IDTurma As Integer In _lTurma
                ListaMatriculas.AddRange(sRefeicoes.GetIDsMatriculas(_IDTurma))
                For Each _idMatricula As Integer In sRefeicoes.GetIDsMatriculas(_IDTurma)
                    ListaRefeicoes.Add(sRefeicoes.DaMatriculaRefeicoes(_idMatricula))
                Next
            Next

            ' Both lookups are fetched in batch from the full ID list gathered above.
            HashMatriculasProcessos = sRefeicoes.GetIDsMatriculasNumeroProcesso(ListaMatriculas)
            HashMatriculasNomes = sRefeicoes.GetIDsMatriculasNome(ListaMatriculas)

        End If

    End Sub

    Private Function GetlTurmas() As List(Of Integer)

        Dim _IDEscola As Integer = ApplicationHelper.GetFromApplication.Escola.ID
        Dim _TmpListaTurmas = (New InovarServices.EnsinoBasico.TurmaService).DaListaTurmas(_IDEscola, _anoLetivo)
        ' Distinct drops repeated PK_Turma values, so each class is loaded only once.
        Return _TmpListaTurmas.Select(Function(x As DTOTurmas) x.PK_Turma).Distinct.ToList

    End Function

    ''' <summary>
    ''' Yields ID/Valor string rows ordered by IDAno, keeping the first class seen for each year;
    ''' for example, IDAno values 5, 5 and 6 give two rows, labelled with NomeAno plus "º ano".
    ''' </summary>
    Public Shared Function GetAnos(ByVal anoLetivo As Integer) As DataTable

        Dim ds As New DataTable
        ds.Columns.Add("ID", GetType(String))
        ds.Columns.Add("Valor", GetType(String))

        Dim listaAnos As New List(Of Integer)

        For Each _Turma In InovarServices.RefeicoesEscolares.RefeicoesService.GetListaDeTurmas(anoLetivo).OrderBy(Function(x) x.IDAno)

            If Not listaAnos.Contains(_Turma.IDAno) Then
                listaAnos.Add(_Turma.IDAno)
                ds.Rows.Add(_Turma.IDAno, _Turma.NomeAno & "º ano")
            End If

        Next

        Return ds

    End Function

    ''' <summary>
    ''' Filters by year, orders by name and keeps the first class for each IDTurma.
    ''' </summary>
    Public Shared Function GetTurmas(ByVal anoLetivo As Integer, ByVal idAno As Integer) As List(Of RefeicoesEscolares.RefeicoesService.Turma)

        Dim listaTurmas As New List(Of Integer)
        Dim lista As New List(Of RefeicoesEscolares.RefeicoesService.Turma)

        For Each _Turma In InovarServices.RefeicoesEscolares.RefeicoesService.GetListaDeTurmas(anoLetivo).Where(Function(x) x.IDAno = idAno).OrderBy(Function(x) x.Nome)

            If Not listaTurmas.Contains(_Turma.IDTurma) Then
                listaTurmas.Add(_Turma.IDTurma)
                lista.Add(_Turma)
            End If

        Next

        Return lista

    End Function

    Public Function GetTurma(ByVal idTurma As Integer)
        Return RefeicoesEscolares.RefeicoesService.GetNomeTurma(idTurma)
    End Function

    ''' <summary>
    ''' Integer keys 0 to 3 are converted to the enum and give the display text used in the Disc12
    ''' column.
    ''' </summary>
    Private Function HashRegimes() As Dictionary(Of InovarServices.RefeicoesEscolares.RefeicoesMatricula.RegimeAlimentar, String)

        Dim Regimes As New Dictionary(Of InovarServices.RefeicoesEscolares.RefeicoesMatricula.RegimeAlimentar, String)

        Regimes(0) = "--"
        Regimes(1) = "Do colégio"
        Regimes(2) = "Traz de casa"
        Regimes(3) = "Almoça em casa"


        Return Regimes

    End Function

    Public Function GetTableToPrint() As DataTable

        init()

        Dim _stringLanche As String = "lanche"
        Dim _stringAlmoco As String = "almoço"
        Dim dt As New DataTable

        dt.Columns.Add("Disc11", GetType(String))
        dt.Columns.Add("Disc12", GetType(String))
        dt.Columns.Add("Num_Proc", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Situacao", GetType(String))

        Dim _ListaFiltrada = ListaRefeicoes
        dt.AcceptChanges()

        ' The values 1, 2 and 3 serve both to select records and as keys into Regimes.
        Dim Almoco As InovarServices.RefeicoesEscolares.RefeicoesMatricula.RegimeAlimentar = 1
        Dim AlmocoFora As InovarServices.RefeicoesEscolares.RefeicoesMatricula.RegimeAlimentar = 2
        Dim Lanche As InovarServices.RefeicoesEscolares.RefeicoesMatricula.RegimeAlimentar = 3
        Dim Regimes = HashRegimes()

        ' There are three passes, one per regime value, so a record matching several regimes
        ' yields one row per matching regime.
        For Each _refeicao As RefeicoesEscolares.RefeicoesMatricula In _ListaFiltrada.Where(Function(x As RefeicoesEscolares.RefeicoesMatricula) x.Contains(Almoco))

            Dim TextoRefeicoes As New List(Of String)
            ' Situacao joins the matching words with "/", for example "almoço/lanche" when both
            ' match, or an empty string when neither does.
            If _refeicao.ContainsAlmoco(Almoco) Then TextoRefeicoes.Add(_stringAlmoco)
            If _refeicao.ContainsLanche(Almoco) Then TextoRefeicoes.Add(_stringLanche)

            ' Enrolments missing from either lookup are skipped instead of raising a missing-key
            ' error.
            If HashMatriculasProcessos.ContainsKey(_refeicao.IDMatricula) AndAlso HashMatriculasNomes.ContainsKey(_refeicao.IDMatricula) Then
                dt.Rows.Add(_refeicao.Turma, Regimes.Item(Almoco), HashMatriculasProcessos(_refeicao.IDMatricula), HashMatriculasNomes(_refeicao.IDMatricula), String.Join("/", TextoRefeicoes))
            End If

        Next


        For Each _refeicao As RefeicoesEscolares.RefeicoesMatricula In _ListaFiltrada.Where(Function(x As RefeicoesEscolares.RefeicoesMatricula) x.Contains(AlmocoFora))

            Dim TextoRefeicoes As New List(Of String)
            If _refeicao.ContainsAlmoco(AlmocoFora) Then TextoRefeicoes.Add(_stringAlmoco)
            If _refeicao.ContainsLanche(AlmocoFora) Then TextoRefeicoes.Add(_stringLanche)

            If HashMatriculasProcessos.ContainsKey(_refeicao.IDMatricula) AndAlso HashMatriculasNomes.ContainsKey(_refeicao.IDMatricula) Then
                dt.Rows.Add(_refeicao.Turma, Regimes.Item(AlmocoFora), HashMatriculasProcessos(_refeicao.IDMatricula), HashMatriculasNomes(_refeicao.IDMatricula), String.Join("/", TextoRefeicoes))
            End If

        Next

        For Each _refeicao As RefeicoesEscolares.RefeicoesMatricula In _ListaFiltrada.Where(Function(x As RefeicoesEscolares.RefeicoesMatricula) x.Contains(Lanche))

            Dim TextoRefeicoes As New List(Of String)
            If _refeicao.ContainsAlmoco(Lanche) Then TextoRefeicoes.Add(_stringAlmoco)
            If _refeicao.ContainsLanche(Lanche) Then TextoRefeicoes.Add(_stringLanche)

            If HashMatriculasProcessos.ContainsKey(_refeicao.IDMatricula) AndAlso HashMatriculasNomes.ContainsKey(_refeicao.IDMatricula) Then
                dt.Rows.Add(_refeicao.Turma, Regimes.Item(Lanche), HashMatriculasProcessos(_refeicao.IDMatricula), HashMatriculasNomes(_refeicao.IDMatricula), String.Join("/", TextoRefeicoes))
            End If

        Next

        ' The result is ordered on Disc11, the class column that GenerateReportExcel later renames
        ' to Turma.
        Return dt.Sort("Disc11", True).ToTable
    End Function

#End Region

End Class
