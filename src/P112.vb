' Builds a report button that produces, for one class and each chosen discipline, a grid of every
' student's absences, recovered absences and absence percentage per module, output as PDF or
' Excel. Print copies session and configuration values into fields and opens a selection dialog.
' The dialog's callback, ConfiguraImpressao, stores the chosen disciplines and options and starts
' a background task. That task, ImprimirMapa, splits each discipline's modules into pages of ten,
' builds one DataTable per page with ImprimirMapa112 and adds it as a report page through GeraPDF.
' MostrarPDFGerado then either shows the captured error or publishes all pages and keeps the bytes
' in _pdf.
Imports InovarServices.GLOBAL_
Imports InovarProfissionalDAL
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class P112
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    Sub New(nomeMenu As String)

        MyBase.New()

        NomeOriginalBotao = "P112"
        ' The displayed text comes from the school service, given the menu name and the button
        ' code twice; the tooltip doubles as the long report name returned by
        ' NomeExtensoRelatorio.
        ButtonText = (New DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Faltas Disciplina/Modulo"
        ' A button click runs the parameterless Print, leaving _send at its default True.
        SetActionToPrintClick(AddressOf Print)

    End Sub

#Region "IAmReportButtonImplementation"

    ''' <summary>
    ''' Passed to PublishWithFileName in MostrarPDFGerado; it stays True unless Print(send) changes
    ''' it.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Entry point for callers going through IAmReportButton: it records whether to send the
    ''' output, then runs the same flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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
    ''' Builds a new dictionary on every call with each ReportDataNeeded value mapped to False, so
    ''' this report requests no extra data from the caller.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ToReturn As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each choice As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ToReturn(choice) = False
            Next

            Return ToReturn
        End Get
    End Property

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais}
        End Get
    End Property

    ''' <summary>
    ''' Empty until MostrarPDFGerado publishes successfully; a run that ends in error leaves the
    ''' previous value in place.
    ''' </summary>
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#End Region
    Private sTurma As New DAL.TurmaService
    Private sCurso As New DAL.CursoService
    Private sModulo As New DAL.ModuloService
    ''' <summary>
    ''' Each entry has the form ID#Name and is parsed in ImprimirMapa.
    ''' </summary>
    Private _LDisciplinas As New List(Of String) ' pode haver seleçao de 1,2,3 discipleinas também
    Private _FKTurma As Integer = 0
    Private _IDDaEscola As Integer = 0
    Private _AnoLectivoInteiro As Integer = 0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _OrdemNaturalModulos As Boolean = False
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _ValorFormulaMinutos As Double = 0
    Private _AnoLectivoTexto As String = ""
    Private _FaltasRecupEntramPercentagem As Boolean = False
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    ''' <summary>
    ''' Holds exception text from the background task; a non-blank value makes MostrarPDFGerado show
    ''' it instead of publishing.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    Private _JuntarFDcomFI As Boolean = False
    Private _AnoCurricular123 As Boolean = False
    Private _SumariosPorHoraInicioFim As Boolean = False
    ''' <summary>
    ''' When True, pages are added and published as Excel instead of a PDF rendered from HTML.
    ''' </summary>
    Private _ImpExcel As Boolean = False
    Private _Nif As String
    Private _pdf() As Byte

    ''' <summary>
    ''' Copies session and application settings into fields before the dialog opens, so the
    ''' background task reads these fields rather than the session.
    ''' </summary>
    Private Sub Print()
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim aplicacao As ApplicationHelper = ApplicationHelper.GetFromApplication()

        _LDisciplinas = New List(Of String)
        _FKTurma = sessao.Report.FK_Turma
        _IDDaEscola = aplicacao.Escola.ID
        _AnoLectivoInteiro = sessao.AnoLectivoProfissional.AnoLectivoInteiro
        _LogotiposRelatoriosDataTable = aplicacao.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = aplicacao.Escola_Profissional.NomeImpressao
        _NumPautaTurmaProcesso = aplicacao.Config_profissional.NumPautaTurmaProcesso
        _OrdemPautaAlfabetica = aplicacao.Config_profissional.OrdenarPautaAlfabeticamente
        _AnoLectivoTexto = sessao.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = aplicacao.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = aplicacao.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = aplicacao.Config_profissional.MostraLicencaNosRelatorios
        _OrdemNaturalModulos = aplicacao.Config_profissional.ConfigOrdemNAturalModulos
        _ValorFormulaMinutos = aplicacao.Config_profissional.GetValorFormulaParaMinutosTempoLectivo(sessao.AnoLectivoProfissional.AnoLectivoInteiro)
        _AnoCurricular123 = aplicacao.Config_profissional.AnoCurricular123
        _SumariosPorHoraInicioFim = aplicacao.Config_profissional.SumariosPorHoraInicioFim
        _Nif = aplicacao.Escola_Profissional.NIF

        ' The discipline already set in the session preselects the dialog; the final list arrives
        ' through the callback.
        Dim idDisciplina As Integer = sessao.Report.FK_Disciplina

        Dim frm As New JEscolherDadosP112
        frm.PopulateForm(_FKTurma, idDisciplina)
        ' The dialog hands its selections to ConfiguraImpressao; printing only starts from there.
        frm.PodeImprimir = AddressOf ConfiguraImpressao
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Stores the dialog choices in fields that ImprimirMapa and GeraPDF read; with an empty
    ''' discipline list it warns and starts nothing.
    ''' </summary>
    Private Sub ConfiguraImpressao(LDisc As List(Of String), FaltasRecupEntramPercentagem As Boolean, JuntarFDcomFI As Boolean, ImpExcel As Boolean)
        _LDisciplinas = LDisc
        _FaltasRecupEntramPercentagem = FaltasRecupEntramPercentagem
        _JuntarFDcomFI = JuntarFDcomFI
        _ImpExcel = ImpExcel
        If _LDisciplinas.Count = 0 Then
            MyMsg.W("Não indicou a Disciplina.", "Impressões")
            Exit Sub
        End If
        ' ImprimirMapa runs as the background work and MostrarPDFGerado runs after it.
        Me.StartAsyncTask(AddressOf ImprimirMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub


    ''' <summary>
    ''' GeraPDF uses this to fill the header object; ImprimirMapa declares a local variable of the
    ''' same name that hides it there.
    ''' </summary>
    Private su As New UtilService

    ''' <summary>
    ''' Runs as the background task. Exceptions become _ErroBarraProgresso text instead of
    ''' propagating, and Finally marks the task finished on both paths.
    ''' </summary>
    Private Sub ImprimirMapa()

        ' Cleared first so an error from an earlier run does not block publishing this one.
        _ErroBarraProgresso = ""

        Try
            Dim NomeCurso As String = sCurso.DaNomeCursoPelaTurma(_FKTurma)
            Dim NomeTurma As String = sTurma.DaNomeDaTurma(_FKTurma, _AnoCurricular123)
            Dim InicioFimCurso As String = sTurma.DaAnoInicioFimCurso(_FKTurma)

            Dim AnoTurma As Integer = sTurma.DaAnoDaTurmas(_FKTurma)

            Dim LAluno As List(Of DALDTOs.DTOListaAlunosDirectorTurma) = sTurma.DaListaAlunosTurma(_FKTurma)

            Dim su As New DAL.UtilService
            ' Shortens every student name in place once; the same list is then reused for every
            ' discipline and page.
            LAluno.ForEach(Sub(c) c.NomeAluno = su.DaNomeReduzido(c.NomeAluno))
            ' Lista de Alunos da Turma + Enturmados.

            Dim idsAlunos As List(Of Integer) = If(Not LAluno.Any, New List(Of Integer), LAluno.Select(Function(x) x.FK_Aluno).Distinct.ToList())

            ' Fixed set of enrolment situation ids whose records are loaded to annotate student
            ' names.
            Dim idsSituacoes As List(Of Integer) = {2, 3, 4, 5, 6}.ToList()

            ' Loaded once for all disciplines and limited to situations dated up to today;
            ' ImprimirMapa112 picks each student's record per oferta curricular.
            Dim dadosSituacao As List(Of DadosSituacaoMatricula) = DaDadosSituacaoMatriculaAlunos(_FKTurma, idsAlunos, idsSituacoes, Now.Date)

            ' Modules per page; this must match the ten column groups built in ImprimirMapa112 and
            ' the Disc1 to Disc10 header slots.
            Dim tam As Integer = 10

            For d As Integer = 0 To _LDisciplinas.Count - 1
                ' Only the text between the first and second '#' becomes the name; a non-numeric
                ' ID throws and ends the whole run through the Catch.
                Dim dados As String() = Split(_LDisciplinas.Item(d), "#")
                Dim DisciplinaID As Integer = CInt(dados(0))
                Dim Disciplina As String = dados(1)

                ' correto 14/09/2012
                Dim ListaModulos As List(Of String) = sModulo.GetListaModulosDisciplina(DisciplinaID, _FKTurma, _OrdemNaturalModulos)

                Dim ModulosH As New Dictionary(Of Integer, List(Of String))
                ' Key of the page in ModulosH. The loop stops after key 4, so at most five pages
                ' of ten modules (50 modules) are printed per discipline.
                Dim IndexDeUmAteCinco As Integer = 0

                Do
                    ' Reached when the discipline has no modules, or when the previous page took
                    ' the last ones.
                    If ListaModulos.Count = 0 Then Exit Do

                    ' Pads the last page to ten with a filler whose first field, the module id, is
                    ' 0. ImprimirMapa112 writes zeros for it and GeraPDF leaves its header blank.
                    ' Example: 23 modules give pages of 10, 10, and 3 plus 7 fillers.
                    If ListaModulos.Count < tam Then
                        For i As Integer = ListaModulos.Count To tam - 1
                            ListaModulos.Add("0#*#0#*##*##*#0#*#0")
                        Next
                    End If

                    ' Copies the first ten entries, then removes them, so ListaModulos shrinks on
                    ' each pass.
                    Dim ListaQuatro As List(Of String) = ListaModulos.GetRange(0, tam)
                    ModulosH.Add(IndexDeUmAteCinco, ListaQuatro)
                    ListaModulos.RemoveRange(0, tam)
                    IndexDeUmAteCinco += 1
                Loop While IndexDeUmAteCinco <= 4


                ' Each page becomes its own report page with the same students and its own ten
                ' module columns.
                For Each key2 As Integer In ModulosH.Keys
                    Dim DT As DataTable = ImprimirMapa112(_FKTurma, DisciplinaID, ModulosH.Item(key2), _FaltasRecupEntramPercentagem, _NumPautaTurmaProcesso, _OrdemPautaAlfabetica, _JuntarFDcomFI, _SumariosPorHoraInicioFim, AnoTurma, LAluno, dadosSituacao)

                    GeraPDF(DT, NomeTurma, NomeCurso, InicioFimCurso, Disciplina, ModulosH.Item(key2))
                Next
            Next
        Catch ex As Exception
            ' The full exception text, shown to the user by MostrarPDFGerado.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on success and failure alike, ending the task started in ConfiguraImpressao.
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one report page from a DataTable of ten module groups and appends it to this button's
    ''' output. It is called once per page, so the published file holds pages in discipline order,
    ''' then page order.
    ''' </summary>
    Private Sub GeraPDF(DT As DataTable, NomeTurma As String, NomeCurso As String, InicioFimCurso As String, Disciplina As String, ListaModulos As List(Of String))

        Dim cons As New Relatorios.Profissional.P112.Relatorio.Construtor
        With cons
            .AnoInicioFim = InicioFimCurso ' = Ano Letivo (INOVAR MAIS ONLINE) MAS INICIO FIM NO PDF
            .DataDeXaY = _AnoLectivoTexto
            .Disciplina = Disciplina
            .MostraLicenciamento = _MostraLicencaNosRelatorios
            .NomeCurso = NomeCurso
            .NomeMod = "Mod. P112"
            .NomeTurma = NomeTurma
        End With
        Dim RPT As New Relatorios.Profissional.P112.Relatorio(cons, _SumariosPorHoraInicioFim)

        Dim dic As New Dictionary(Of String, Object)

        'CABEÇALHO DINÂMICO PARA OS MÓDULOS DE UMA DISCIPLINA
        Dim cabec As New Relatorios.Profissional.P112.Relatorio.Cabecalho

        ' Fills Disc1 onward in module order. Example: 12#*#1#*#3#*#45#*#30 gives "Mod.3 (30T)"
        ' from fields 2 and 4; a filler with id 0 gives an empty slot.
        For m As Integer = 0 To ListaModulos.Count - 1
            Dim Modulos As String() = Split(ListaModulos.Item(m), "#*#")
            'Numero Modulo#*#NumOrdemModulo#*#NumSequencia#*#PKModulo#*#NTempos
            Dim str As String = ""
            If CInt(Modulos(0)) <> 0 Then
                str = "Mod." & Modulos(2) & " (" & Modulos(4) & "T)"
            End If
            dic.Add("Disc" & CStr(m + 1), str)
        Next

        su.SetValuesOfDictionaryTo(Of Relatorios.Profissional.P112.Relatorio.Cabecalho)(dic, cabec)

        RPT.SetCabecalho(cabec)

        ' The generic type must match the column type chosen in ImprimirMapa112: Double for hours,
        ' Integer for counted tempos.
        If _SumariosPorHoraInicioFim Then
            RPT.SetToReport(Of Double)(DT)
        Else
            RPT.SetToReport(Of Integer)(DT)
        End If

        ' Uses the same Excel or PDF choice as MostrarPDFGerado applies when publishing.
        Me.AddPage(RPT, If(_ImpExcel, InovarMais.Core.Shared.DownloadContentType.Excel, InovarMais.Core.Shared.DownloadContentType.PDFFromHtml), False)

    End Sub

    ''' <summary>
    ''' Completion step of the background task. It either shows the error captured in ImprimirMapa,
    ''' or publishes every page added by GeraPDF under the file name Faltas_Disciplinas_Mod and
    ''' stores the bytes for the PDF property.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            _pdf = PublishWithFileName(_send, If(_ImpExcel, InovarMais.Core.Shared.DownloadContentType.Excel, InovarMais.Core.Shared.DownloadContentType.PDFFromHtml), "", "Faltas_Disciplinas_Mod", False)
            ' The cursor is reset only on the success path.
            Cursor = Gizmox.WebGUI.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' One enrolment-line situation per row, filled by ExecuteTypedList from the columns selected
    ''' in DaDadosSituacaoMatriculaAlunos.
    ''' </summary>
    Private Class DadosSituacaoMatricula

        Public Property Fk_Aluno As Integer

        Public Property Fk_SituacaoMatricula As Integer

        Public Property Fk_Matricula As Integer

        Public Property Fk_Disciplina As Integer

        Public Property Fk_ComponenteFormacao As Integer

        Public Property Pk_OfertaCurricular As Integer

        Public Property DataSituacao As DateTime?

        Public Property Abreviatura As String

        Public Property Ano As Integer

    End Class

    ''' <summary>
    ''' Loads enrolment situations for the class. It joins oferta curricular, turno, curricular
    ''' distribution and matrix to enrolment lines, enrolments and the situation table, filtering by
    ''' the _FKTurma field.
    ''' </summary>
    Private Function DaDadosSituacaoMatriculaAlunos(idTurma As Integer,
                                                       idsAlunos As List(Of Integer),
                                                       idsSituacoes As List(Of Integer),
                                                       dataLimite As DateTime?) As List(Of DadosSituacaoMatricula)

        Dim situacoes As New List(Of DadosSituacaoMatricula)

        Dim query = DAL.DB.Select(DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula,
                                            DAL.Matricula.Columns.Fk_Aluno,
                                            DAL.LinhaMatricula.Columns.Fk_Matricula,
                                            DAL.MatrizCurricular.Columns.Fk_Disciplina,
                                            DAL.MatrizCurricular.Columns.Fk_ComponenteFormacao,
                                            DAL.LinhaMatricula.Columns.DataSituacao,
                                            DAL.SituacaoMatricula.Columns.Abreviatura,
                                            DAL.DistribuicaoCurricular.AnoColumn.QualifiedName,
                                            DAL.OfertaCurricular.Columns.Pk_OfertaCurricular
                                            ).From(DAL.OfertaCurricular.Schema) _
            .InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn,
                        DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn,
                        DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn,
                        DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(DAL.LinhaMatricula.Fk_OfertaTurnoColumn,
                        DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(DAL.Matricula.Pk_MatriculaColumn,
                        DAL.LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(DAL.SituacaoMatricula.Pk_SituacaoMatriculaColumn,
                        DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn) _
            .Where(DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(_FKTurma)

        ' Each optional filter applies only when given: an empty id list puts no restriction on
        ' that column, and a null date sets no upper bound.
        If idsAlunos.Any Then
            query.And(DAL.Matricula.Columns.Fk_Aluno).In(idsAlunos)
        End If

        If idsSituacoes.Any Then
            query.And(DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(idsSituacoes)
        End If

        If dataLimite.HasValue Then
            query.And(DAL.LinhaMatricula.Columns.DataSituacao) _
            .IsLessThanOrEqualTo(dataLimite.Value.Date.ToSqlDate)
        End If

        ' Result columns are mapped onto DadosSituacaoMatricula properties by name.
        situacoes = query.ExecuteTypedList(Of DadosSituacaoMatricula)()

        Return situacoes
    End Function

    ''' <summary>
    ''' Builds one row per student for a page of ten modules: Processo, then Nome, then three counts
    ''' and a percentage for each module. IDOfertaCurricular receives the discipline id sent by
    ''' ImprimirMapa.
    ''' </summary>
    Private Function ImprimirMapa112(IDTurma As Integer, IDOfertaCurricular As Integer, ListaModulos As List(Of String),
                                     FaltasRecupEntramPercentagem As Boolean,
                                     OrdemNumeroProcesso As Boolean, OrdemAlfabetica As Boolean, JuntarFDcomFI As Boolean, SumariosPorHoraInicioFim As Boolean, anoLetivoTurma As Integer, listaAlunosTurma As List(Of DALDTOs.DTOListaAlunosDirectorTurma), dadosSituacaoMatricula As List(Of DadosSituacaoMatricula)) As DataTable

        Dim DT As New DataTable

        ' Types 1 and 4 are always counted; type 3 is added when JuntarFDcomFI is set.
        Dim listaFaltasRegistadas As List(Of Integer) = {1, 4}.ToList()

        If JuntarFDcomFI Then
            listaFaltasRegistadas.Add(3)
        End If

        ' Hours mode needs Double columns for fractional hours; otherwise the counts of tempos are
        ' Int32.
        Dim tipoColuna As Type = If(SumariosPorHoraInicioFim, GetType(System.Double), GetType(System.Int32))

        DT.Columns.Add("Processo", GetType(System.Int32))
        DT.Columns.Add("Nome", GetType(System.String))

        ' Ten groups, one per module slot, matching the page size used in ImprimirMapa.
        For i As Integer = 1 To 10

            DT.Columns.Add("TLecionados_Disc" & CStr(i), tipoColuna)
            DT.Columns.Add("TFaltas_Disc" & CStr(i), tipoColuna)
            DT.Columns.Add("TRecuperados_Disc" & CStr(i), tipoColuna)
            If SumariosPorHoraInicioFim Then
                DT.Columns.Add("PecentagemFaltas_Disc" & CStr(i), GetType(System.Double))
            Else
                DT.Columns.Add("PercentagemFaltas_Disc" & CStr(i), GetType(System.Double))
            End If

        Next

        ' Each row supplies values only up to the tenth module group, so these Total columns
        ' receive nothing here.
        DT.Columns.Add("TLecionados_Total", tipoColuna)
        DT.Columns.Add("TFaltas_Total", tipoColuna)
        DT.Columns.Add("TRecuperados_Total", tipoColuna)
        DT.Columns.Add("PercentagemFaltas_Total", GetType(System.Double))

        DT.AcceptChanges()

        Dim apartir2021 As Boolean = False
        ' From school year 2021 on, absences are matched to summaries by start and end time even
        ' outside hours mode.
        If anoLetivoTurma >= 2021 Then
            apartir2021 = True
        End If

        ' Faltas registadas
        Dim dtFaltasRegistadas As DataTable = DAL.DB.Select(DAL.LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta,
                                                              DAL.LinhaMatriculaFaltum.Columns.DataFalta,
                                                               DAL.TempoTipoFaltum.Columns.Tempo,
                                                              DAL.Matricula.Columns.Fk_Aluno,
                                                              DAL.TempoTipoFaltum.Columns.Fk_TipoFalta,
                                                              DAL.TempoTipoFaltum.Columns.Pk_TempoTipoFalta,
                                                              DAL.OfertaTurno.Columns.Pk_OfertaTurno,
                                                              DAL.TempoTipoFaltum.Columns.HoraInicio,
                                                              DAL.TempoTipoFaltum.Columns.HoraTermo,
                                                              DAL.TempoTipoFaltum.Fk_ProfessorSumarioColumn.QualifiedName).From(DAL.LinhaMatriculaFaltum.Schema) _
                                        .InnerJoin(DAL.LinhaMatricula.Pk_LinhaMatriculaColumn, DAL.LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                                        .InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn) _
                                        .InnerJoin(DAL.TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, DAL.LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                                        .InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                        .InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                         .Where(DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(DAL.TempoTipoFaltum.Columns.Fk_TipoFalta).In(listaFaltasRegistadas) _
                                         .And(DAL.OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                                        .ExecuteDataSet.Tables(0)

        ' Distinct summaries for the class and oferta curricular. Grouping on every selected
        ' column gives one row per date, tempo, module distribution, turno, times and summary id.
        Dim dtProfSumario As DataTable = DAL.DB.Select(New SubSonic.Aggregate(DAL.ProfessorSumario.Columns.DataSumario, DAL.ProfessorSumario.Columns.DataSumario, SubSonic.AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo, DAL.AnoLectivoTempoLectivoTurma.Columns.Tempo, SubSonic.AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo, DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo, SubSonic.AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(DAL.ProfessorSumario.Columns.Fk_OfertaTurno, DAL.ProfessorSumario.Columns.Fk_OfertaTurno, SubSonic.AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(DAL.ProfessorSumario.HoraInicioColumn, DAL.ProfessorSumario.Columns.HoraInicio, SubSonic.AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(DAL.ProfessorSumario.HoraFimColumn, DAL.ProfessorSumario.Columns.HoraFim, SubSonic.AggregateFunction.GroupBy),
                                                         New SubSonic.Aggregate(DAL.ProfessorSumario.Pk_ProfessorSumarioColumn, DAL.ProfessorSumario.Columns.Pk_ProfessorSumario, SubSonic.AggregateFunction.GroupBy)
                                                         ).From(DAL.ProfessorSumario.Schema) _
                                      .InnerJoin(DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn, DAL.ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                                      .InnerJoin(DAL.AnoLectivoTempoLectivoTurma.Pk_AnoLectivoTempoLectivoColumn, DAL.ProfessorSumario.Fk_TempoLectivoColumn) _
                                      .Where(DAL.ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                      .And(DAL.DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                                      .ExecuteDataSet.Tables(0)

        ' Recovery records for every summary of the class; the loop below narrows them per absence
        ' and module.
        Dim dtFaltasRecupera As DataTable = DAL.DB.Select(DAL.EstatutoAlunoSumarioRecupera.Columns.Fk_LinhaMatriculaFalta,
                                                    DAL.ProfessorSumario.Columns.Fk_DistribuicaoModulo,
                                                    DAL.EstatutoAlunoSumarioRecupera.Columns.Fk_TempoTipoFalta,
                                                    DAL.ProfessorSumario.Columns.HoraInicio,
                                                    DAL.ProfessorSumario.Columns.HoraFim).From(DAL.EstatutoAlunoSumarioRecupera.Schema) _
            .InnerJoin(DAL.ProfessorSumario.Pk_ProfessorSumarioColumn, DAL.EstatutoAlunoSumarioRecupera.Fk_SumarioColumn) _
            .Where(DAL.ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma) _
            .ExecuteDataSet.Tables(0)

        ' Turno ids of the oferta curricular. Adding 0 lets summaries without a turno match and
        ' keeps the IN list built below from being empty.
        Dim listaFKsO As List(Of Integer) = New DAL.CursoService().GetFKsOfertasTurno(IDOfertaCurricular)
        listaFKsO.Add(0)

        For Each aluno As DALDTOs.DTOListaAlunosDirectorTurma In listaAlunosTurma
            ' The Processo column holds either the process number or the class order number,
            ' depending on configuration, and is the sort key when sorting is not alphabetical.
            Dim ordem As Integer = If(OrdemNumeroProcesso, aluno.Processo, aluno.NumOrdem)


            Dim lst As New List(Of String)

            lst.Add(CStr(ordem))

            Dim Nome As String = aluno.NomeAluno

            Dim fkAluno As Integer = aluno.FK_Aluno
            Dim idMatricula As Integer = aluno.IDMatricula
            ' Takes the first situation matching this oferta curricular, student and enrolment.
            ' With a non-blank abbreviation and a date, the name gets a suffix holding the
            ' abbreviation and that date as day, month, year.
            Dim dadosAlunoSituacao As DadosSituacaoMatricula = dadosSituacaoMatricula.Find(Function(x As DadosSituacaoMatricula) x.Pk_OfertaCurricular = IDOfertaCurricular AndAlso x.Fk_Aluno = fkAluno AndAlso x.Fk_Matricula = idMatricula)
            If Not dadosAlunoSituacao Is Nothing AndAlso Not String.IsNullOrWhiteSpace(dadosAlunoSituacao.Abreviatura) Then
                If dadosAlunoSituacao.DataSituacao.HasValue Then
                    Nome &= String.Format(" - {0} ({1})", dadosAlunoSituacao.Abreviatura, dadosAlunoSituacao.DataSituacao.Value.Date.To_ddmmyyyy_ZeroPadded())
                End If
            End If

            lst.Add(Nome)

            For iModulos As Integer = 0 To ListaModulos.Count - 1
                Dim Modulos As String() = Split(ListaModulos.Item(iModulos), "#*#")
                'Numero Modulo#*#NumOrdemModulo#*#NumSequencia#*#PKModulo#*#NTempos
                Dim IDModulo As Integer = CInt(Modulos(0))

                ' Field 4 is the number of tempos; in hours mode, field 5 (the total hours)
                ' replaces it as the percentage divisor.
                Dim NTempos As Double = CInt(Modulos(4))
                If SumariosPorHoraInicioFim Then
                    NTempos = CDbl(Modulos(5)) 'total de horas
                End If

                ' Counts and durations are kept side by side; only one set is written, chosen by
                ' SumariosPorHoraInicioFim.
                Dim LecionadosFaltas As Integer = 0
                Dim LecionadosFaltas_Inj As Integer = 0  ' acrescentado 04-01-2011
                Dim RecuperadosFaltas_Dipl As Integer = 0
                Dim PercentagemFaltas As Double = 0

                Dim LecionadosFaltasT As New TimeSpan
                Dim LecionadosFaltas_InjT As New TimeSpan  ' acrescentado 04-01-2011
                Dim RecuperadosFaltas_DiplT As New TimeSpan


                ' Set when the student has any registered absence in this discipline, even if none
                ' falls in this module.
                Dim temFaltasOuSumarios As Boolean = False
                ' Filler slots with id 0 skip counting and get four zeros.
                If IDModulo <> 0 Then
                    ' contabilizar faltas e particualridades para o aluno-módulo
                    'pesquisa das faltas com base no modulo
                    For Each row As DataRow In dtFaltasRegistadas.Select("FK_Aluno = " & aluno.FK_Aluno)


                        temFaltasOuSumarios = True

                        Dim datau As Date = row.Try("DataFalta", New Date(1900, 1, 1))
                        Dim idOT As Integer = row.Try("PK_OfertaTurno", 0)
                        Dim horaInicio As String = row.Try(DAL.TempoTipoFaltum.Columns.HoraInicio, "00:00")
                        Dim horaFim As String = row.Try(DAL.TempoTipoFaltum.Columns.HoraTermo, "00:00")

                        ' Finds the summary for this absence in this module: the same module
                        ' distribution, a turno of the oferta curricular or 0, and the same date.
                        Dim efectivoCriterio As String = "FK_DistribuicaoModulo = " & CStr(IDModulo) & " AND FK_OfertaTurno IN (" & String.Join(", ", listaFKsO) & ") AND DataSumario = '" & datau.Date.To_yyyymmdd_ZeroPadded & "'"
                        ' The summary must also match either on start and end times (hours mode,
                        ' or year 2021 on) or on the tempo number.
                        If SumariosPorHoraInicioFim OrElse apartir2021 Then
                            efectivoCriterio &= " AND " & DAL.ProfessorSumario.Columns.HoraInicio & " = '" & horaInicio & "' AND " & DAL.ProfessorSumario.Columns.HoraFim & " = '" & horaFim & "'"
                        Else
                            efectivoCriterio &= " AND Tempo = " & CStr(row.Try("Tempo", 0))
                        End If

                        Dim rowsEfectivo As DataRow() = dtProfSumario.Select(efectivoCriterio)

                        For Each rowe As DataRow In rowsEfectivo
                            Dim datau2 As Date = rowe.Try("DataSumario", New Date(1900, 1, 1))
                            ' idPS1 is the summary linked on the absence. When it is set and
                            ' differs, only a candidate whose id differs by exactly one is
                            ' accepted. Example: a link to 120 accepts 119 or 121 and skips 123.
                            Dim idPS1 As Integer = row.Try("fk_professorsumario", 0)
                            Dim idPS2 As Integer = rowe.Try("Pk_professorsumario", 0)

                            If datau2.Date = datau.Date Then 'esta
                                If idPS1 > 0 AndAlso idPS1 <> idPS2 Then
                                    Dim diff As Integer = (idPS1 - idPS2)
                                    If diff <> 1 AndAlso diff <> -1 Then
                                        Continue For
                                    End If
                                End If
                                ' Types 1 and 3 feed the first count and type 4 feeds the second;
                                ' the duration comes from the absence's own start and end times.
                                Select Case row.Try("FK_TipoFalta", 0)
                                    Case 1, 3
                                        LecionadosFaltas += 1
                                        LecionadosFaltasT += DAL.UtilService.CalculaDiferencaEntreHoras(horaInicio, horaFim)
                                    Case 4
                                        LecionadosFaltas_Inj += 1
                                        LecionadosFaltas_InjT += DAL.UtilService.CalculaDiferencaEntreHoras(horaInicio, horaFim)
                                    Case Else

                                End Select
                                ' Stops at the first accepted summary, so one absence counts at
                                ' most once per module.
                                Exit For
                            End If
                        Next

                        'pesquisa dos recuperados com base no modulo
                        'tem de ser aqui, dentro do ciclo das faltas ... NÃO PODE ESTAR FORA...
                        Dim criterio As String = "FK_LinhaMatriculaFalta = " & row.Try("PK_LinhaMatriculaFalta", 0) & " AND FK_DistribuicaoModulo = " & IDModulo
                        ' Must sit inside the absence loop because the criterion uses this
                        ' absence's id and times, or its tempo record id.
                        If SumariosPorHoraInicioFim OrElse apartir2021 Then
                            criterio &= " AND " & DAL.ProfessorSumario.Columns.HoraInicio & " = '" & horaInicio & "' AND " & DAL.ProfessorSumario.Columns.HoraFim & " = '" & horaFim & "'"
                        Else
                            criterio &= " AND FK_TempoTipoFalta = " & row.Try("Pk_TempoTipoFalta", 0)
                        End If

                        Dim rowsRecuperaModulo As DataRow() = dtFaltasRecupera.Select(criterio)
                        For Each rowsRec As DataRow In rowsRecuperaModulo

                            ' Each matching recovery adds one and the duration of its summary's
                            ' start and end times.
                            RecuperadosFaltas_Dipl += 1
                            RecuperadosFaltas_DiplT += DAL.UtilService.CalculaDiferencaEntreHoras(rowsRec.Try(DAL.ProfessorSumario.Columns.HoraInicio, "00:00"), rowsRec.Try(DAL.ProfessorSumario.Columns.HoraFim, "00:00"))

                        Next

                    Next

                End If

                If temFaltasOuSumarios Then
                    If SumariosPorHoraInicioFim Then
                        ' Durations are written as hours rounded to two decimals.
                        lst.Add(Math.Round(LecionadosFaltasT.TotalHours, 2).ToString)
                        lst.Add(Math.Round(LecionadosFaltas_InjT.TotalHours, 2).ToString)
                        lst.Add(Math.Round(RecuperadosFaltas_DiplT.TotalHours, 2).ToString)
                    Else
                        lst.Add(CStr(LecionadosFaltas))
                        lst.Add(CStr(LecionadosFaltas_Inj))
                        lst.Add(CStr(RecuperadosFaltas_Dipl))
                    End If

                    ' With a divisor of zero the percentage stays 0.
                    If NTempos <> 0 Then
                        If SumariosPorHoraInicioFim Then
                            Dim numfaltasSumaT As TimeSpan = LecionadosFaltasT + LecionadosFaltas_InjT
                            If FaltasRecupEntramPercentagem Then
                                ' Recovered time is subtracted only when configured, and the
                                ' result is floored at zero.
                                numfaltasSumaT = numfaltasSumaT - RecuperadosFaltas_DiplT
                                If numfaltasSumaT.TotalHours < 0 Then
                                    numfaltasSumaT = New TimeSpan
                                End If
                            End If
                            PercentagemFaltas = Math.Round((100 * numfaltasSumaT.TotalHours) / NTempos, 2)
                        Else

                            Dim numfaltasSuma As Integer = 0
                            If FaltasRecupEntramPercentagem Then
                                numfaltasSuma = (LecionadosFaltas + LecionadosFaltas_Inj) - RecuperadosFaltas_Dipl
                                If numfaltasSuma < 0 Then
                                    numfaltasSuma = 0
                                End If
                            Else
                                numfaltasSuma = LecionadosFaltas + LecionadosFaltas_Inj
                            End If
                            ' Example: 3 type-1 absences and 1 type-4 absence with 1 recovery over
                            ' 30 tempos give 100*3/30 = 10 with the option on, and 100*4/30 =
                            ' 13.33 with it off.
                            PercentagemFaltas = Math.Round((100 * numfaltasSuma) / NTempos, 2)
                        End If

                    End If

                    lst.Add(CStr(PercentagemFaltas))
                Else
                    ' No absences for the student in this discipline, or a filler slot: all four
                    ' values are zero.
                    lst.Add("0")
                    lst.Add("0")
                    lst.Add("0")
                    lst.Add("0")
                End If

            Next

            ' The string values are converted to the typed columns when the row is added.
            DT.Rows.Add(lst.ToArray)
            DT.AcceptChanges()
        Next

        ' Sorting through the default view and ToTable returns a new sorted table; Processo sorts
        ' numerically because the column is Int32.
        Dim Dv As DataView = DT.DefaultView

        If OrdemAlfabetica Then
            Dv.Sort = "Nome"
        Else
            Dv.Sort = "Processo"
        End If

        Return Dv.ToTable

    End Function

End Class
