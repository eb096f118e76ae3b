' Builds the taught-hours report for all vocational classes. A dialog collects the date range and
' options, then Imprime produces one Crystal Reports document per block of up to 19 classes and,
' optionally, a separate non-teaching-activity report built from lesson summaries. Each block's
' DataTable and class titles are kept in LDTparaExcel, and the activity rows in LinhasparaExcel,
' so that GeraExcelV2 can merge them into one spreadsheet. Output is either downloaded directly or
' published on the message bus, depending on the _send flag that Print(send) sets around a run.
' Imprime resets this shared state at its start.
#Region "Imports"

Imports System.IO
Imports Relatorios.Alunos.MCF05
Imports InovarServices.UserOptionsHelper
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Reporting

#End Region

''' <summary>
''' Report button limited to the vocational teaching level. Through IAmReportButton, callers can
''' trigger printing and then read the generated file bytes from PDF.
''' </summary>
Public Class P034
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Properties & Fields - Public"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip()
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText()
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _result As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value is mapped to False, so callers preparing data for this
            ' report load nothing; the report fetches its own data inside Imprime.
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                _result(value) = False
            Next

            'nenhuma informação é necessária

            Return _result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissionais}
        End Get
    End Property

    ''' <summary>
    ''' Returns the bytes of the latest output, whatever its format (PDF, zip of XLS exports, or
    ''' XLSX); stays Nothing until a run produces output.
    ''' </summary>
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#End Region

#Region "Properties & Fields - Private"
    ''' <summary>
    ''' True makes every output path call SendFile for a direct download; False publishes a
    ''' Msg.ImprimeRelatorio with the same bytes instead.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService

    ''' <summary>
    ''' Maps each block's DataTable to its list of 19 class titles, padded with empty strings;
    ''' position i in the list matches the column HorasTurma(i+1) of that table.
    ''' </summary>
    Private LDTparaExcel As New Dictionary(Of DataTable, List(Of String))() 'para o caso de a impressao ser em excel, esta lista armazena os datatable das impressoes e os respectivos titulos das turmas de cada DT

    ''' <summary>
    ''' Replaced on every run by the rows that GeraLinhasRelatorioMCF05 produces, so GeraExcelV2
    ''' reads the activity data of the latest run.
    ''' </summary>
    Private LinhasparaExcel As New Concurrent.ConcurrentBag(Of Relatorios.Alunos.MCF05.Formula)    'designacao das colunas e respectivas linhas para impressao do relatorio de mapa de actividades nao lectivas

    ''' <summary>
    ''' Passed into every ImprimirHorasTurmas call and extended with the list that call returns, so
    ''' each later block receives everything returned for earlier blocks in the same run.
    ''' </summary>
    Private _ListaAulasConjuntas As New List(Of String)
#End Region

#Region "Constructor"
    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P034"
        ' The button caption comes from the school service, keyed by the menu name and the report
        ' code.
        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P034")

        Me.ButtonToolTip = "Mapa de horas lecionadas - Todas as turmas"

        ' A click on the button goes to the parameterless Print, which leaves _send at its default
        ' True.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "Functions"

    ''' <summary>
    ''' Entry point for callers that choose the delivery mode; _send is set back to True once Print
    ''' returns.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub
    Private Sub Print()

        ' The dialog's allowed range is the current school year: 1 September of AnoLectivoInteiro
        ' to 31 August of the following year, e.g. year N gives 1 September N to 31 August N+1.
        Dim _form As New JEscolherDadosP034 With {.Data_Minima = CDateMinha("01-09-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro), .Data_Maxima = CDateMinha("31-08-" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro + 1)}
        _form.FillAnosEscolares()
        ' Imprime runs as a callback when the user confirms the dialog, receiving the chosen dates
        ' and options.
        _form.PodeImprimir = AddressOf Imprime
        _form.ShowDialog()

    End Sub
    ''' <summary>
    ''' Runs the whole print: it collects streams from one or both reports, then either merges them
    ''' into a PDF, zips them, or rebuilds a single XLSX, and finally delivers the result according
    ''' to _send.
    ''' </summary>
    Private Sub Imprime(DataDe As Date, DataAte As Date, ImprimirNomeReduzido As Boolean, ImpExcel As Boolean, ImpAulas As Boolean, ImpApoios As Boolean, FKAnoTurmas As Integer, SoDocentesExternos As Boolean, IncluirSumariosFCT As Boolean)

        Dim _listaStreamsPDF As List(Of Stream) = New Generic.List(Of Stream)

        ' All state shared with the helpers is reset first, so data from an earlier run cannot
        ' leak into this one.
        LDTparaExcel.Clear()
        _ListaAulasConjuntas.Clear()
        LinhasparaExcel = New Concurrent.ConcurrentBag(Of Relatorios.Alunos.MCF05.Formula)

        Me.Cursor = Cursors.WaitCursor

        Dim NomeFicheiroFinal As String
        ' The file name reflects which parts were requested. With neither part selected the method
        ' restores the cursor and returns without producing any output or warning.
        If ImpAulas AndAlso ImpApoios Then
            NomeFicheiroFinal = "Horas_Leccionadas"
        ElseIf ImpAulas Then
            NomeFicheiroFinal = "Horas_Leccionadas_Turmas"
        ElseIf ImpApoios Then
            NomeFicheiroFinal = "Horas_Leccionadas_Act_N_Lectivas"
        Else
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        If ImpAulas Then
            _listaStreamsPDF.AddRange(ImprimeMapa034(DataDe, DataAte, ImprimirNomeReduzido, ImpExcel, FKAnoTurmas, SoDocentesExternos, IncluirSumariosFCT))
        End If
        If ImpApoios Then
            Dim streamApoio As Stream = ImprimeMapaMCF05(DataDe, DataAte, ImprimirNomeReduzido, ImpExcel, FKAnoTurmas, SoDocentesExternos)
            ' ImprimeMapaMCF05 returns Nothing when there are no activity rows, so no empty stream
            ' enters the list.
            If Not IsNothing(streamApoio) Then _listaStreamsPDF.Add(streamApoio)
        End If

        ' The list is empty only when no class block and no activity report produced a stream;
        ' that case shows the no-records warning instead of a file.
        If _listaStreamsPDF.Any Then

            If ImpExcel Then

                ' For E_INOVAR users the exported streams are not used; GeraExcelV2 rebuilds a
                ' single XLSX from LDTparaExcel and LinhasparaExcel. Other users get the per-block
                ' Excel exports packed into one zip.
                If SessionHelper.GetFromSession().User.E_INOVAR Then
                    GeraExcelV2()
                Else
                    _pdf = Zip.CompressStreamsToByteArray(_listaStreamsPDF, ".xls")
                    If _send Then SendFile(_pdf, NomeFicheiroFinal & ".zip", DownloadContentType.Xlsx) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeFicheiroFinal, ".zip", DownloadContentType.Xlsx))
                End If

            Else
                ' The PDF streams are merged in list order: class blocks first, then the activity
                ' report.
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, _listaStreamsPDF, False)
                If _send Then SendFile(_pdf, NomeFicheiroFinal & ".pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeFicheiroFinal, ".pdf", DownloadContentType.Pdf))
            End If

        Else

            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)

        End If


        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The report layout has nineteen class columns, so the classes are split into blocks of at
    ''' most 19, keyed 1, 2, 3 and so on. For example, 45 classes give blocks of 19, 19 and 7, and
    ''' each block becomes one document.
    ''' </summary>
    Private Function ImprimeMapa034(DataDe As Date, DataAte As Date, ImprimirNomeReduzido As Boolean, ImpExcel As Boolean, FKAnoTurmas As Integer, soDocentesExternos As Boolean, incluirSumariosFCT As Boolean) As List(Of Stream)
        ' Limita a 19 linhas
        Dim ListaTurmas As List(Of String) = New List(Of String)
        Dim ListaTurmasID As List(Of Integer) = New List(Of Integer)
        ' Lists the classes available for the school in the current school year.
        Dim _lista As List(Of InovarProfissionalDAL.DALDTOs.DTOTurmas) = ServicoTurma.DaListaTurmasDisponiveis(ApplicationHelper.GetFromApplication().Escola.ID, SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro, 2, ApplicationHelper.GetFromApplication().Config_profissional.AnoCurricular123)
        ' A nonzero FKAnoTurmas keeps only the classes of that curricular year; zero keeps them
        ' all.
        If FKAnoTurmas Then
            _lista.RemoveAll(Function(x) x._FKAnoTurma <> FKAnoTurmas)
        End If

        Dim _listaNomesTurmas As New Dictionary(Of Integer, List(Of String))
        Dim _listaIDsTurmas As New Dictionary(Of Integer, List(Of Integer))

        Dim _ctrLinhas As Integer = 0
        Dim _ctrListas As Integer = 1
        For Each item In _lista

            ' When a block already holds 19 classes, it is stored under its number before the
            ' lists are cleared and the next class is counted. The check runs before adding, so
            ' the 20th class opens block 2.
            If _ctrLinhas = 19 Then
                _listaIDsTurmas.Add(_ctrListas, ListaTurmasID.Clone)
                _listaNomesTurmas.Add(_ctrListas, ListaTurmas.Clone)
                ListaTurmas.Clear()
                ListaTurmasID.Clear()
                _ctrListas += 1
                _ctrLinhas = 0
            End If

            _ctrLinhas += 1

            ' The title joins the part of Ano_Turma before the first '(' with the class name. For
            ' example, "10(1)" and "A" give "10-A"; without a '(' the whole Ano_Turma is used.
            Dim _cod As String() = Split(item.Ano_Turma, "(")
            ListaTurmas.Add(_cod(0) & "-" & item.Nome_Turma)
            ListaTurmasID.Add(item.PK_Turma)
        Next
        ' The final partial block is stored here. With no classes at all no block exists, and the
        ' method returns an empty list.
        If ListaTurmas.Count Then
            _listaIDsTurmas.Add(_ctrListas, ListaTurmasID)
            _listaNomesTurmas.Add(_ctrListas, ListaTurmas)
        End If

        Dim _result As New List(Of Stream)

        ' The subtitle combines the year label and the external-teachers note. For example,
        ' Ano2AnoEfa with soDocentesExternos gives "Ano 2(11) - Só Docentes Externos"; a year
        ' outside the three cases leaves only the note, or nothing.
        Dim TituloReport As String = ""
        If FKAnoTurmas Then
            Select Case FKAnoTurmas
                Case InovarServices.EnsinoBasico.AnoTurma.Ano1AnoEfa
                    TituloReport = "Ano 1(10)"
                Case InovarServices.EnsinoBasico.AnoTurma.Ano2AnoEfa
                    TituloReport = "Ano 2(11)"
                Case InovarServices.EnsinoBasico.AnoTurma.Ano3AnoEfa
                    TituloReport = "Ano 3(12)"
            End Select
        End If
        If soDocentesExternos Then
            If Trim(TituloReport) = "" Then
                TituloReport = "Só Docentes Externos"
            Else
                TituloReport += " - Só Docentes Externos"
            End If
        End If

        ' Each block becomes one stream, and blocks whose export returns Nothing are skipped.
        For Each item In _listaIDsTurmas.Keys
            Dim _stream As Stream = GeraMapaP034(_listaNomesTurmas(item), _listaIDsTurmas(item), DataDe, DataAte, ImprimirNomeReduzido, ImpExcel, soDocentesExternos, incluirSumariosFCT, TituloReport)
            If _stream IsNot Nothing Then
                _result.Add(_stream)
            End If
        Next
        Return _result
    End Function
    ''' <summary>
    ''' Builds one block's document. It fetches that block's hours per teacher, records the table
    ''' and titles for the Excel merge, fills the report's formula fields, and exports the report to
    ''' Excel or PDF.
    ''' </summary>
    Private Function GeraMapaP034(ListaTurmas As List(Of String), ListaTurmasID As List(Of Integer), DataDe As Date, DataAte As Date, ImprimirNomeReduzido As Boolean, ImpExcel As Boolean, soDocentesExternos As Boolean, incluirSumariosFCT As Boolean, TituloReport As String) As Stream

        Dim result As Stream = Nothing

        ' Pads the titles to exactly 19 entries (indices 0 to 18) so the Turma1 to Turma19 loop
        ' below always has a value. For example, 7 titles get 12 empty strings, and a full block
        ' gets none.
        For i = ListaTurmas.Count To 18
            ListaTurmas.Add("")
        Next

        Dim SessionVars As SessionHelper = SessionHelper.GetFromSession
        Dim AppVars As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' The service returns a pair: Item1 is the hours table for these class IDs, and Item2 is a
        ' list of strings that is added to _ListaAulasConjuntas for the following blocks.
        Dim ResultDaFuncao = ServicoImpressoes.ImprimirHorasTurmas(ListaTurmasID, DataDe, DataAte, SessionVars.AnoLectivoProfissional.AnoLectivoInteiro, AppVars.Escola.ID, ImprimirNomeReduzido, AppVars.Config_profissional.SumariosPorHoraInicioFim, _ListaAulasConjuntas, soDocentesExternos, incluirSumariosFCT, AppVars.Escola_Profissional.CodigoMISI)
        Dim DT As DataTable = ResultDaFuncao.Item1
        _ListaAulasConjuntas.AddRange(ResultDaFuncao.Item2)

        ' The DataTable instance itself is the key, and the padded title list is stored with it,
        ' so GeraExcelV2 can pair each HorasTurmaN column with its title.
        LDTparaExcel.Add(DT, ListaTurmas)

        ' The Using block disposes the report after export; the exported stream is returned beyond
        ' it.
        Using rpt As New P034_Relacao_Horas_Leccionadas_Docente_Por_Turma_Mensal_
            rpt.Database.Tables(0).SetDataSource(DT)
            rpt.Subreports(0).Database.Tables(0).SetDataSource(AppVars.Escola_Profissional.LogotiposRelatoriosDataTable)
            rpt.Subreports(1).Database.Tables(0).SetDataSource(AppVars.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Formula fields take Crystal formula text, so string values are wrapped in single
            ' quotes to become literals.
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(AppVars.Escola_Profissional.NomeImpressao) & "'"
            rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionVars.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rpt.DataDefinition.FormulaFields("DataDeXaY").Text = "'" & "De " & DataDe.ToShortDateString & " Até " & DataAte.ToShortDateString & "'"
            For i = 0 To 18
                ' Single quotes inside a title are doubled, so a name containing a quote stays one
                ' literal instead of breaking the formula.
                rpt.DataDefinition.FormulaFields("Turma" & (i + 1) & "").Text = "'" & Replace(ListaTurmas(i), "'", "''") & "'"
            Next
            ' NomeTurma is set only when a subtitle exists; otherwise the report keeps its own
            ' formula.
            If Trim(TituloReport) <> "" Then
                rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & TituloReport & "'"
            End If
            rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P034'"
            rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(AppVars.Config_profissional.LicenciadoNosRelatorios) & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(AppVars.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' This field gets the bare Boolean text, e.g. True, without quotes, so the formula
            ' evaluates as a Boolean rather than a string.
            rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = AppVars.Config_profissional.MostraLicencaNosRelatorios & ""

            ' The format must match the later step: Excel exports are zipped and PDFs are merged
            ' in Imprime.
            If ImpExcel Then
                result = rpt.ExportToStream(ExportFormatType.Excel)
            Else
                result = rpt.ExportToStream(ExportFormatType.PortableDocFormat)
            End If

        End Using

        Return result


    End Function

    ''' <summary>
    ''' Builds the non-teaching-activity report. It returns Nothing when no rows exist; otherwise it
    ''' sorts the rows by teacher name, then by role, and renders them as Excel 97 or PDF.
    ''' </summary>
    Private Function ImprimeMapaMCF05(DataDe As Date, DataAte As Date, ImprimirNomeReduzido As Boolean, ImpExcel As Boolean, FKAnoTurmas As Integer, SoDocentesExternos As Boolean) As Stream

        Dim result = GeraLinhasRelatorioMCF05(DataDe, DataAte, ImprimirNomeReduzido, ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123, FKAnoTurmas, SoDocentesExternos)
        If Not result.Any Then
            Return Nothing
        End If

        Dim res = result.OrderBy(Function(x) x.Nome).ThenBy(Function(x) x.Cargo)

        Dim rel As New Relatorios.Alunos.MCF05
        rel.AddConstrutor(New Relatorios.Alunos.MCF05.Construtor With {.IDRelatorio = "Mod. P034", .Datas = $"De {Dates.To_ddmmyyyy_ZeroPadded(DataDe)} até {Dates.To_ddmmyyyy_ZeroPadded(DataAte)} "})
        rel.AddSource(res)

        Dim returnBytes As Byte()
        If ImpExcel Then
            returnBytes = rel.ToExcel97(False)
        Else
            returnBytes = rel.ToPDF()
        End If
        ' The bytes are wrapped in a MemoryStream so this report fits in the same list as the
        ' Crystal export streams.
        Return New MemoryStream(returnBytes)

    End Function

    ''' <summary>
    ''' Used as a dictionary key in GeraLinhasRelatorioMCF05. Structure equality compares both
    ''' fields, so the same role in the same class always accumulates into one entry.
    ''' </summary>
    Private Structure CargosPorTurma

        Private _cargo As InovarServices.CorrespondenciaAtividadesNaoLetivaService.Correspondencia
        Public Property cargo() As InovarServices.CorrespondenciaAtividadesNaoLetivaService.Correspondencia
            Set(ByVal value As InovarServices.CorrespondenciaAtividadesNaoLetivaService.Correspondencia)
                _cargo = value
            End Set
            Get
                Return _cargo
            End Get
        End Property

        Private _fkTurma As Integer
        Public Property fkTurma() As Integer
            Set(ByVal value As Integer)
                _fkTurma = value
            End Set
            Get
                Return _fkTurma
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' Totals non-teaching time per teacher, per role and per class from two sources. Activity
    ''' summaries add their real start-to-end duration, while vocational DT/DC summaries each add
    ''' one fixed period. The result becomes one Formula row per teacher/role/class and is also
    ''' stored in LinhasparaExcel.
    ''' </summary>
    Private Function GeraLinhasRelatorioMCF05(DataDe As Date, DataAte As Date, ImprimirNomeReduzido As Boolean, AnoCurricular123 As Boolean, FKAnoTurmas As Integer, soDocentesExternos As Boolean) As IEnumerable(Of Relatorios.Alunos.MCF05.Formula)

        Dim _result = New Concurrent.ConcurrentBag(Of Relatorios.Alunos.MCF05.Formula)
        Dim _anoletivo As Integer = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro
        ' valorFormula is the length of one teaching period in hours. Zero falls back to 0.75; a
        ' value above 1 is read as minutes and divided by 60, e.g. 45 becomes 0.75.
        Dim valorFormula As Double = ApplicationHelper.GetFromApplication.Config_profissional.GetValorFormulaParaMinutosTempoLectivo(_anoletivo)
        If valorFormula = 0 Then
            valorFormula = 0.75
        Else
            If valorFormula > 1 Then valorFormula = valorFormula / 60
        End If

        Dim Lista_Sumarios As IEnumerable(Of InovarServices.DALDTOs.DTOSumariosActividadesNaoLectivas) = InovarServices.CorrespondenciaAtividadesNaoLetivaService.GetSumariosANLecCargosFSE(DataDe, DataAte)
        Dim _sumariosProfissionais As IEnumerable(Of InovarProfissionalDAL.DALDTOs.DTOSumarioDTurmaDCurso) = InovarProfissionalDAL.DAL.FSEService.GetSumariosANLecCargosFSE(DataDe, DataAte, _anoletivo)

        If soDocentesExternos Then
            Dim lista_Docenentes_Externos_ID As New List(Of Integer)
            Dim ServicoProfessor As New InovarProfissionalDAL.DAL.ProfessorService
            Dim _ListaProfsExternosDT As DataTable = ServicoProfessor.DaListaProfessoresAnoLectivo(_anoletivo, ApplicationHelper.GetFromApplication.Escola.ID, True)
            If _ListaProfsExternosDT.Rows.Count > 0 Then
                lista_Docenentes_Externos_ID = InovarMais.Core.Extensions.Data.DataTables.ColumnAsList(_ListaProfsExternosDT, "IDProfessor")
            End If
            If lista_Docenentes_Externos_ID.Count = 0 Then lista_Docenentes_Externos_ID.Add(-99)
            ' Both summary sources are reduced to the teachers that DaListaProfessoresAnoLectivo
            ' returned.
            Lista_Sumarios = Lista_Sumarios.Where(Function(x) lista_Docenentes_Externos_ID.Contains(x.FK_Professor)).ToList
            _sumariosProfissionais = _sumariosProfissionais.Where(Function(x) lista_Docenentes_Externos_ID.Contains(x.FK_Professor)).ToList
        End If

        ' CARACTERIZACAO
        If FKAnoTurmas Then
            Dim _serviceTurmaEnsinoBasico As New InovarServices.EnsinoBasico.TurmaService
            Dim _serviceTurmaProfissional As New InovarProfissionalDAL.DAL.TurmaService
            ' Each distinct class in each source has its year looked up through that source's own
            ' service, and summaries of classes from another year are removed. There is one lookup
            ' per class, not per summary.
            Dim listaTurmas As List(Of Integer) = InovarMais.Core.Extensions.Collections.Lists.Distinct(Lista_Sumarios, Function(x) x.FK_Turma).ToList
            Dim listaTurmasProfissional As List(Of Integer) = InovarMais.Core.Extensions.Collections.Lists.Distinct(_sumariosProfissionais, Function(x) x.FK_Turma).ToList
            For Each IdTurma In listaTurmas
                Dim idAno As Integer = _serviceTurmaEnsinoBasico.DaIDAnoPeloIDTurma(IdTurma)
                If idAno <> FKAnoTurmas Then
                    Lista_Sumarios = Lista_Sumarios.Where(Function(x) x.FK_Turma <> IdTurma).ToList
                End If
            Next
            For Each IdTurma In listaTurmasProfissional
                Dim idAno As Integer = _serviceTurmaProfissional.GetPKAnoTurma(IdTurma)
                If idAno <> FKAnoTurmas Then
                    _sumariosProfissionais = _sumariosProfissionais.Where(Function(x) x.FK_Turma <> IdTurma).ToList
                End If
            Next
        End If

        ' reembolsos cargos
        Dim reembolsosCargos As Dictionary(Of Integer, InovarDal.DALENSINOBASICO.ActividadesNaoLectiva) = InovarServices.EnsinoBasico.UtilService.HashActividadesNaoLectiva(InovarMais.Core.Extensions.Collections.Lists.Distinct(Lista_Sumarios, Function(x) x.FK_ActividadeNaoLectiva))
        'determinar lista de turmas
        Dim allTurmas As Dictionary(Of Integer, InovarProfissionalDAL.DAL.Turma) = InovarServices.EnsinoBasico.UtilService.HashTurmaProfissional(Lista_Sumarios.Select(Function(x) x.FK_Turma).Union(_sumariosProfissionais.Select(Function(y) y.FK_Turma)))

        'determinar lista de professores    
        Dim allIDprofessores As IEnumerable(Of Integer) = InovarMais.Core.Extensions.Collections.Lists.Distinct(Lista_Sumarios, Function(x) x.FK_Professor).Union(InovarMais.Core.Extensions.Collections.Lists.Distinct(_sumariosProfissionais, Function(y) y.FK_Professor)).Distinct

        'obter dados completos dos professores    
        Dim dados_dos_prof As Dictionary(Of Integer, InovarDal.DALIDENT.Professor) = InovarServices.EnsinoBasico.UtilService.DaIdentProfs(allIDprofessores)

        ' Teachers are processed in parallel. Each iteration has its own cargosHoras, reads the
        ' shared dictionaries only, and adds rows to a ConcurrentBag, so row order is not fixed;
        ' callers sort by Nome.
        Parallel.ForEach(allIDprofessores,
                         Sub(pkProfessor)

                             Dim cargosHoras As New Dictionary(Of CargosPorTurma, TimeSpan)

                             Dim _dadosProf As InovarDal.DALIDENT.Professor = dados_dos_prof(pkProfessor)

                             'percorrer as actividades nao lectivas
                             For Each sum In From x As InovarServices.DALDTOs.DTOSumariosActividadesNaoLectivas In Lista_Sumarios.AsEnumerable Where x.FK_Professor = pkProfessor

                                 Dim d As TimeSpan = Nothing
                                 ' The activity's official correspondence becomes the role part of
                                 ' the key, so different activities with the same correspondence
                                 ' add up together.
                                 Dim actividadeNL As InovarDal.DALENSINOBASICO.ActividadesNaoLectiva = reembolsosCargos(sum.FK_ActividadeNaoLectiva)

                                 'estrutura para guardar cargo/turma/totalhoras
                                 Dim X1 As New CargosPorTurma
                                 X1.cargo = actividadeNL.CorrespondeciaOficial
                                 X1.fkTurma = sum.FK_Turma

                                 'inciar o quadro
                                 If Not cargosHoras.ContainsKey(X1) Then
                                     cargosHoras(X1) = New TimeSpan(0, 0, 0)
                                 End If

                                 ' Duration is HoraTermo minus HoraInicio on the summary's date,
                                 ' e.g. 14:00 to 15:30 adds 1:30. If parsing throws, d stays zero,
                                 ' so the key exists but gains nothing.
                                 Try
                                     Dim _HoraInicio As Date = CDate(Dates.To_ddmmyyyy_ZeroPadded(sum.DataSumario) & " " & sum.HoraInicio)
                                     d = CDate(Dates.To_ddmmyyyy_ZeroPadded(sum.DataSumario) & " " & sum.HoraTermo) - _HoraInicio
                                 Catch ex As Exception
                                 End Try
                                 cargosHoras(X1) += d
                             Next

                             For Each sumario In From x In _sumariosProfissionais Where x.FK_Professor = pkProfessor
                                 'estrutura para guardar cargo/turma/totalhoras
                                 Dim X1 As New CargosPorTurma
                                 Dim C1 As InovarServices.CorrespondenciaAtividadesNaoLetivaService.Correspondencia

                                 ' Only vocational summaries of type DT or DC, in any letter case,
                                 ' count; any other type is skipped before a key is created.
                                 Select Case sumario.TipoSumario.ToUpper

                                     Case "DT"
                                         C1 = InovarServices.CorrespondenciaAtividadesNaoLetivaService.Correspondencia.DocenteTitular

                                     Case "DC"
                                         C1 = InovarServices.CorrespondenciaAtividadesNaoLetivaService.Correspondencia.DocenteCoadjuvante
                                     Case Else
                                         Continue For

                                 End Select
                                 X1.cargo = C1

                                 X1.fkTurma = sumario.FK_Turma

                                 ' Each vocational summary counts as one period of 60 ×
                                 ' valorFormula minutes, rounded by CInt, e.g. 0.75 gives 45
                                 ' minutes.
                                 Dim d1 As New TimeSpan(0, CInt(60 * valorFormula), 0)

                                 If Not cargosHoras.ContainsKey(X1) Then
                                     cargosHoras(X1) = d1
                                 Else
                                     cargosHoras(X1) += d1
                                 End If

                             Next

                             ' One Formula row is emitted per role/class pair of this teacher.
                             For Each item In cargosHoras
                                 Dim _formula As New Relatorios.Alunos.MCF05.Formula

                                 _formula.AnoLetivo = _anoletivo.ToString
                                 _formula.Nome = If(ImprimirNomeReduzido, _dadosProf.NomeReduzido, _dadosProf.Nome)
                                 _formula.NIF = _dadosProf.NumeroContribuinte
                                 _formula.Cargo = item.Key.cargo.GetDescription
                                 ' Horas is the total in hours with two decimals. Tempos divides
                                 ' the hours by the period length, e.g. 3 hours at 0.75 gives 4
                                 ' periods.
                                 _formula.Horas = item.Value.TotalHours.ToString("N2")
                                 _formula.Tempos = Math.Round(item.Value.TotalHours / valorFormula, 2).ToString

                                 ' Class 0 gives an empty Turma; other classes show the
                                 ' curricular-year description followed by the class designation.
                                 If item.Key.fkTurma = 0 Then
                                     _formula.Turma = ""
                                 Else
                                     With allTurmas(item.Key.fkTurma)
                                         _formula.Turma = String.Format("{0} {1}", InovarProfissionalDAL.DAL.UtilService.GetDescricaoAnoCurricular(.Fk_Ano, AnoCurricular123), .Designacao)
                                     End With
                                 End If


                                 _result.Add(_formula)
                             Next

                         End Sub)

        ' Stored so GeraExcelV2 can add the activity columns when the Excel path rebuilds the
        ' spreadsheet.
        LinhasparaExcel = _result

        Return _result

    End Function

    ''' <summary>
    ''' Builds one XLSX with a row per teacher. It adds one hours column per class title across all
    ''' blocks and a Total_Turmas column, then, if activity rows exist, one column per class/role
    ''' pair and a Total_Ativ_N_Letivas column, and finally sorts by Nome.
    ''' </summary>
    Private Sub GeraExcelV2()

        If LDTparaExcel.Count = 0 Then
            MyMsg.W("Não existem dados para imprimir")
            Exit Sub
        End If

        Dim _dataTotal As New DataTable
        _dataTotal.Columns.Add("Nome", GetType(System.String))
        For Each _DT As DataTable In LDTparaExcel.Keys
            Dim ctr_col As Integer = 1
            For Each _linha In LDTparaExcel(_DT)
                ' An empty title marks the padding added in GeraMapaP034, so the rest of that
                ' block is skipped.
                If _linha = "" Then Exit For
                _dataTotal.Columns.Add(_linha, GetType(System.Double))
                ' The very first class column creates the rows: one per NomeDocente in that
                ' block's table, holding HorasTurma1. Later columns only fill those existing rows
                ' by name lookup.
                If _dataTotal.Rows.Count = 0 Then
                    'é a 1a chamada
                    For Each rowDev As DataRow In _DT.Rows
                        _dataTotal.Rows.Add(CStr(rowDev("NomeDocente")), CDbl(rowDev("HorasTurma1")))
                    Next
                Else
                    For Each rowTotal As DataRow In _dataTotal.Rows
                        ' Rows are matched by teacher name, with quotes doubled for the Select
                        ' filter; the first match is used, and a teacher absent from this block
                        ' gets 0.
                        Dim res() As DataRow = _DT.Select("NomeDocente = '" & Replace(CStr(rowTotal("Nome")), "'", "''") & "'")
                        If res IsNot Nothing AndAlso res.Count > 0 Then
                            ' ctr_col counts positions within the block, so the title at position
                            ' n reads HorasTurma(n).
                            rowTotal(_linha) = CDbl(res(0)("HorasTurma" & ctr_col))
                        Else
                            rowTotal(_linha) = 0
                        End If
                    Next
                End If
                ctr_col += 1
            Next
        Next

        'actualizar coluna de totais para as turmas
        _dataTotal.Columns.Add("Total_Turmas", GetType(System.Double))
        For Each rowDev As DataRow In _dataTotal.Rows
            Dim totaldasColunas As Double = 0
            ' Column 0 is Nome and the last column is the Total_Turmas just added, so only the
            ' class columns are summed. For example, Nome plus 25 classes plus Total gives 27
            ' columns, and columns 1 to 25 are summed.
            For col As Integer = 1 To _dataTotal.Columns.Count - 2
                totaldasColunas += CDbl(rowDev(col))
            Next
            rowDev("Total_Turmas") = InovarProfissionalDAL.DAL.UtilService.Arredonda(totaldasColunas, 2)
        Next

        'substituir e somar as linhas
        If LinhasparaExcel IsNot Nothing AndAlso LinhasparaExcel.Count > 0 Then

            '1- obter as combinacoes turma/cargos
            Dim _ListaTurmasCargosMCF05 As New List(Of String)
            For Each item In LinhasparaExcel
                ' Distinct Turma##Cargo pairs are collected in first-seen order; each pair becomes
                ' one column.
                Dim x As String = item.Turma & "##" & item.Cargo
                If Not _ListaTurmasCargosMCF05.Contains(x) Then
                    _ListaTurmasCargosMCF05.Add(x)
                End If
            Next
            '2- para cada combinacao somar aos docentes
            For Each _CombinacaoTurCargo In _ListaTurmasCargosMCF05
                Dim kiki = Split(_CombinacaoTurCargo, "##")
                Dim ptr_Turma As String = kiki(0)
                Dim ptr_Cargo As String = kiki(1)

                ' The column is named "Turma - Cargo", or just the role when the class is blank.
                Dim _ColName As String = ptr_Turma & If(ptr_Turma = "", "", " - ") & ptr_Cargo
                _dataTotal.Columns.Add(_ColName, GetType(System.Double))
                '3-inicializar a 0 para todos os records
                For Each rowDev As DataRow In _dataTotal.Rows
                    rowDev(_ColName) = 0
                Next
                '4 - somar as horas
                For Each item In LinhasparaExcel.Where(Function(x) x.Turma = ptr_Turma And x.Cargo = ptr_Cargo)
                    Dim res() As DataRow = _dataTotal.Select("Nome = '" & Replace(item.Nome, "'", "''") & "'")
                    If res IsNot Nothing AndAlso res.Count > 0 Then
                        ' The value is assigned from Horas of the matching row; a name with no row
                        ' in the table is ignored.
                        res(0)(_ColName) = CDbl(item.Horas)
                    End If
                Next
            Next

            'acrescentar coluna total para as nao lectivas
            _dataTotal.Columns.Add("Total_Ativ_N_Letivas", GetType(System.Double))
            ' Sums only the activity columns built from _ListaTurmasCargosMCF05, rounded to two
            ' decimals.
            For Each dr As DataRow In _dataTotal.Rows
                Dim total As Double = 0
                For Each key In _ListaTurmasCargosMCF05
                    Dim kiki = Split(key, "##")
                    Dim ptr_Turma As String = kiki(0)
                    Dim ptr_Cargo As String = kiki(1)
                    Dim _ColName As String = ptr_Turma & If(ptr_Turma = "", "", " - ") & ptr_Cargo
                    total += CDbl(dr(_ColName))
                Next
                dr("Total_Ativ_N_Letivas") = InovarProfissionalDAL.DAL.UtilService.Arredonda(total, 2)
            Next

        End If

        Dim _finalDT As DataTable = _dataTotal.Sort("Nome", True).ToTable
        ' The file name is fixed to the classes variant, whichever parts were selected.
        _pdf = _finalDT.ExportToNewXLSXByteArrayExcel(False, "")
        If _send Then SendFile(_pdf, "Horas_Leccionadas_Turmas.xlsx", DownloadContentType.Xlsx) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Leccionadas_Turmas", ".xlsx", DownloadContentType.Xlsx))

    End Sub
#End Region
End Class
