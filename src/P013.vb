' Builds the individual school record report for professional-level students and delivers it as
' one merged PDF or as a zip of Word files. A click runs Print, which checks the user, reads the
' student and class from the session report state, copies school and year settings into fields,
' loads the disciplines and opens a selection dialog. The dialog calls AbreProgressBar with the
' chosen options, which starts ImprimeMapa013 as an async task. That task decides which students
' to print, logs the sensitive fields through SaveRGPD and calls GeraRelatorio once per student,
' each call adding one exported stream to _ListaPDF. MostraResultado runs afterwards and either
' sends the file or publishes it on the bus.
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports System.Linq
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarMais.Core.Extensions.Data
Imports MembershipRolesProfiles.RGPD

Public Class P013
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Chooses delivery in MostraResultado: True downloads the file and False publishes it on the
    ''' bus. It is set by the interface Print(send) and otherwise stays True.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    ''' <summary>
    ''' These service instances live as long as the button and are reused by every per-student call
    ''' in one run.
    ''' </summary>
    Private ServicoImpressoes As New ImpressoesService
    Private ServicoHabilitacoes As New HabilitacaoService
    Private ServicoUtil As New UtilService
    Private ServicoCurso As New CursoService
    Private ServicoMatricula As New MatriculaService
    Private ServicoFCT As New FCTService

    ''' <summary>
    ''' indica se veio no menu "Turmas"->"Listata de Matriculas por Turmas"
    ''' antes de chamar o relatorio terá que indicar tambem a matricula em "Report.FK_Matricula"
    ''' </summary>
    ''' <remarks></remarks>
    Public VeioDoMenuTurmasMatriculas As Boolean = False
    ''' <summary>
    ''' Public flag set by the caller; when True, Print takes the student and class straight from
    ''' the session report, as in the classes-menu path.
    ''' </summary>
    Public VeioDoMenuHabilitacoes As Boolean = False
    ''' <summary>
    ''' _PKAluno and _IDTurma hold the student and class for the whole run; ImprimeMapa013 fills
    ''' _IDTurma from the enrolment when it is still 0.
    ''' </summary>
    Private _PKAluno As Integer = 0
    Private _IDTurma As Integer = 0

    ''' <summary>
    ''' Raised before Print reads the session report, so handlers run first and anything they store
    ''' in the session is seen by the reads that follow.
    ''' </summary>
    Public Event ClicouBotao()

    Public Sub New(ByVal nomeMenu As String,
                   Optional bt_text As String = "P013")
        MyBase.New()

        NomeOriginalBotao = bt_text

        ' The button text comes from the school service for this menu, with the original button
        ' text given both as the name and as the fallback.
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Registo individual do percurso escolar (livro de termos)"
        ' Only the menu name BarraImpressoesTurmasMatriculas sets this flag; it is also passed on
        ' to the dialog's PopulateForm.
        VeioDoMenuTurmasMatriculas = (nomeMenu = "BarraImpressoesTurmasMatriculas")
        ' Registers the private parameterless Print as the click action, so a click uses whatever
        ' delivery mode _send currently holds.
        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Interface entry point: it stores the delivery mode first because MostraResultado reads _send
    ''' only at the very end of the run.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A fresh map is built on each read with every ReportDataNeeded value set to False,
            ' and then only Aluno is marked as needed.
            Dim l As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each option_ As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                l(option_) = False
            Next

            l(ReportDataNeeded.Aluno) = True
            Return l
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Gathers the context for one run and opens the options dialog; no report is generated here,
    ''' that starts only when the dialog calls back.
    ''' </summary>
    Private Sub Print()

        Dim _sh = SessionHelper.GetFromSession
        Dim _ah = ApplicationHelper.GetFromApplication

        ' Users flagged E_INOVAR get no dialog and no message.
        If Not _sh.User.E_INOVAR Then

            RaiseEvent ClicouBotao()
            If VeioDoMenuTurmasMatriculas Then
                _PKAluno = _sh.Report.FK_Aluno
                _IDTurma = _sh.Report.FK_Turma
            ElseIf VeioDoMenuHabilitacoes Then
                _PKAluno = _sh.Report.FK_Aluno
                _IDTurma = _sh.Report.FK_Turma
            Else
                ' Reset on each run so an earlier multi-student selection does not carry over; for
                ' example three session enrolments switch on the per-student list with their three
                ' values as student keys, while a single enrolment keeps the single-student path.
                _MenuRelatoriosVariosAlunos = False
                If _sh.Report.Matriculas IsNot Nothing Then
                    If _sh.Report.Matriculas.Count > 1 Then
                        _MenuRelatoriosVariosAlunos = True
                        Me._ListaFKSAlunos = _sh.Report.Matriculas.Select(Function(x) x.Value).ToList()
                    End If
                End If
                _PKAluno = _sh.Report.FK_Aluno
                _IDTurma = _sh.Report.FK_Turma
            End If

            ' A zero student key stops with a warning even in multi-student mode, because FK_Aluno
            ' is still read from the session above.
            If _PKAluno = 0 Then
                MyMsg.W("Não indicou o aluno.", "Impressões")
                Exit Sub
            Else
                ' Settings are copied into fields because the later steps, run through
                ' StartAsyncTask, read only these fields and not the session.
                Me._AnoLectivoInteiro = _sh.AnoLectivoProfissional.AnoLectivoInteiro
                Me._IDDaEscola = _ah.Escola.ID
                Me._ConfigOrdemNAturalModulos = _ah.Config_profissional.ConfigOrdemNAturalModulos
                Me._AnoLectivoInicio1Periodo = _sh.AnoLectivoProfissional.AnoLectivoInicio1Periodo
                Me._AnoLectivoFim3Periodo = _sh.AnoLectivoProfissional.AnoLectivoFim3Periodo
                Me._LogotiposRelatoriosDataTable = _ah.Escola_Profissional.LogotiposRelatoriosDataTable
                Me._EscolaNomeEscolaImpressao = _ah.Escola_Profissional.NomeImpressao
                Me._LicenciadoNosRelatorios = _ah.Config_profissional.LicenciadoNosRelatorios
                Me._NomeEmpresaNosRelatorios = _ah.Config_profissional.NomeEmpresaNosRelatorios
                Me._MostraLicencaNosRelatorios = _ah.Config_profissional.MostraLicencaNosRelatorios
                Me._EscolaNomeCargoOrgaoGestaoFinal = _ah.Escola.TipoOrgaoGestao
                Me._TipoChefeServicosAdministrativos = _ah.Escola.TipoChefeServicosAdministrativos
                Me._AnoCurricular123 = _ah.Config_profissional.AnoCurricular123
                Me._CodigoEscolaMISI = _ah.Escola_Profissional.CodigoMISI
                Me._IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

                ' Emptied here so that streams from an earlier run are not merged into this one.
                _ListaPDF.Clear()

                Dim IDsAlunos As String = ""
                ' When the student has several enrolments grouped for this class, the returned
                ' text of ids widens the discipline query; otherwise an empty string is passed.
                Dim r_agrup_matricula = New MatriculaServiceNew().CheckMultiplaMatricTurma_GetAgrupMatricula(Me._IDTurma, Me._PKAluno)
                If r_agrup_matricula.Item1 Then
                    IDsAlunos = r_agrup_matricula.Item2
                End If

                ' The dialog receives this dataset and hands back, through DsDisciplinas, the one
                ' used for printing.
                Me._DSDisciplinas = New DataSet
                Me._DSDisciplinas.Tables.Add(Me.ServicoHabilitacoes.DaListaDisciplinasHabilitacoesDataTable(Me._IDTurma, Me._PKAluno, Me._IDDaEscola, Me._CodigoEscolaMISI, IDsAlunos))

                Dim caixaDialogo As New JEscolherDadosP013ComDisciplinas()
                caixaDialogo.lDiscHabilitacoes = Me._DSDisciplinas
                ' The last argument is False only in multi-student mode.
                caixaDialogo.PopulateForm(Me._IDTurma, Me._PKAluno, VeioDoMenuTurmasMatriculas, True, True, True, Not _MenuRelatoriosVariosAlunos)

                ' The dialog calls AbreProgressBar with the chosen options when printing is
                ' confirmed.
                caixaDialogo.PodeImprimir = AddressOf AbreProgressBar
                caixaDialogo.ShowDialog()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies every dialog option into fields before starting the async task, since ImprimeMapa013
    ''' and GeraRelatorio read only the fields.
    ''' </summary>
    Private Sub AbreProgressBar(dados As JEscolherDadosP013ComDisciplinas.DadosP013ComDisciplina)
        _TipoImpressao = dados.Tipo
        _NotasAnoLectivoActual = dados.NotasAnoLectivoActual
        _EntreDatas = dados.EntreDatas
        _Data_Inicio = dados.DataInicio
        _Data_Fim = dados.DataFim
        _DSDisciplinas = dados.DsDisciplinas
        _ImpWord = dados.ImpWord
        _ImpPaginacao = dados.ImpPaginacao
        _SemColunaRubrica = dados.SemColunaRubrica
        _MediaCursoDL139 = dados.MediaCursoDL139
        _TodosAlunos = dados.TodosAlunos
        _MostraFCT = dados.MostraFCT
        _MostraPAP = dados.MostraPAP
        _MostraObservacoes = dados.MostraObs
        'Modo de Impressao
        _LinhaModulosCorAlternada = dados.LinhaModulosCorAlternada
        _OBSMatricula = dados.OBSMatriculas
        _AssinaturaDTDisciplinas = dados.AssinaturaDTDisciplinas
        _MediaEmPontos = dados.MediaEmPontos


        ' The upper signature label is either the course director text or the school's management
        ' body type.
        If dados.AssinaturaDC Then
            Me._EscolaNomeCargoOrgaoGestao = "O(a) Diretor(a) de Curso"
        Else
            Me._EscolaNomeCargoOrgaoGestao = ApplicationHelper.GetFromApplication.Escola.TipoOrgaoGestao
        End If


        ' The final signature label was reset to TipoOrgaoGestao in Print, so it differs only when
        ' this option is chosen on the current run.
        If dados.AssinaturaServicosAdministracaoEscolar Then
            Me._EscolaNomeCargoOrgaoGestaoFinal = Me._TipoChefeServicosAdministrativos
        End If

        ' ImprimeMapa013 runs as the task and MostraResultado is given as the step that shows the
        ' result.
        StartAsyncTask(AddressOf ImprimeMapa013, AddressOf MostraResultado, 900, "", Nothing)
    End Sub

    ''' <summary>
    ''' Picks one of three student sets and generates one report per student. The set is the
    ''' class-less single student, every student of the class, or the session's selected list (else
    ''' the single student); each student is logged through SaveRGPD before its report.
    ''' </summary>
    Private Sub ImprimeMapa013()
        ' Cleared first so MostraResultado does not show an error left over from a previous run.
        _ErroBarraProgresso = ""
        Try
            ' Pode estar matriculado duas vezes na mesma turma
            Dim idMatriculaAluno As Integer = 0
            ' With no class known, the enrolment for the school year is looked up: the first list
            ' item becomes the class id and the second the enrolment id. An empty list generates
            ' nothing, and MostraResultado then reports that there is no data.
            If Me._IDTurma = 0 Then
                Dim l As List(Of Integer) = Me.ServicoMatricula.DaDadosMatriculaAluno(Me._PKAluno, Me._AnoLectivoInteiro, Me._IDTurma)
                If l.Count <> 0 Then
                    Me._IDTurma = l(0)
                    idMatriculaAluno = l(1)
                    SaveRGPD({_PKAluno}.ToList)
                    Me.GeraRelatorio(Me._PKAluno, Me._IDTurma, idMatriculaAluno)
                End If
            Else
                If _TodosAlunos Then
                    Dim ltAlunos As List(Of DTOListaAlunosDirectorTurma) = New TurmaService().DaListaAlunosTurma(_IDTurma)
                    ' Must run before the loop: it records the disciplines selected in the dialog
                    ' while _DSDisciplinas still holds them, because the per-student overload
                    ' replaces that dataset.
                    GetDisciplinasImprimir()

                    For Each aluno In ltAlunos
                        GetDisciplinasImprimir(aluno.FK_Aluno, _IDTurma, _IDDaEscola)
                        SaveRGPD({aluno.FK_Aluno}.ToList)
                        GeraRelatorio(aluno.FK_Aluno, _IDTurma, aluno.IDMatricula)
                    Next
                Else
                    ' Each student's discipline table is reloaded here without the dialog's
                    ' filtering and without grouped enrolment ids.
                    If _MenuRelatoriosVariosAlunos Then
                        For Each ifkaluno In _ListaFKSAlunos
                            Me._DSDisciplinas = New DataSet
                            Me._DSDisciplinas.Tables.Add(Me.ServicoHabilitacoes.DaListaDisciplinasHabilitacoesDataTable(Me._IDTurma, ifkaluno, Me._IDDaEscola, Me._CodigoEscolaMISI, ""))
                            idMatriculaAluno = Me.ServicoMatricula.DaIDMatriculaAluno(ifkaluno, Me._IDTurma, "")
                            SaveRGPD({ifkaluno}.ToList)
                            Me.GeraRelatorio(ifkaluno, Me._IDTurma, idMatriculaAluno)
                        Next
                    Else
                        idMatriculaAluno = Me.ServicoMatricula.DaIDMatriculaAluno(Me._PKAluno, Me._IDTurma, "")
                        SaveRGPD({_PKAluno}.ToList)
                        Me.GeraRelatorio(Me._PKAluno, Me._IDTurma, idMatriculaAluno)
                    End If
                End If
            End If
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            Me.SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Table 0 holds one row per discipline, with the Pk_Disciplina, FkComponenteFormacao,
    ''' NomeExtenso and ClassificacaoFinal columns read in this class.
    ''' </summary>
    Private _DSDisciplinas As New DataSet
    ''' <summary>
    ''' One exported stream per student, PDF or Word depending on _ImpWord, merged or zipped by
    ''' MostraResultado.
    ''' </summary>
    Private _ListaPDF As New List(Of IO.Stream)
    Private _ImpWord As Boolean = False
    Private _ImpPaginacao As Boolean = True
    ''' <summary>
    ''' #G112 - F - 103. Proposta de Melhoria M330 -Relatório P013;
    ''' Reduir as assinaturas no próprio módulo caso o parâmetro configurado assim o preveja. 
    ''' Nestes casos, devem ser preenchidas no final de cada plano de curso em todos os módulos;
    ''' </summary>
    ''' <remarks></remarks>
    Private _SemColunaRubrica As Boolean = False
    Private _MediaCursoDL139 As Boolean = False
    Private _AnoCurricular123 As Boolean = False
    Private _IP As String = ""

    ''' <summary>
    ''' Keys in the form discipline key, "##", training component key, used to carry the dialog's
    ''' selection across students.
    ''' </summary>
    Private _LDisciplinasImprimir As New List(Of String)

    ''' <summary>
    ''' Builds the selection keys from the current dataset; for example a row with Pk_Disciplina 15
    ''' and FkComponenteFormacao 2 gives "15##2".
    ''' </summary>
    Private Sub GetDisciplinasImprimir()
        _LDisciplinasImprimir.Clear()

        For Each row As DataRow In _DSDisciplinas.Tables(0).Rows
            Dim DisciplinaSaveDB As String = row.Try("Pk_Disciplina", 0) & "##" & row.Try("FkComponenteFormacao", 0)
            _LDisciplinasImprimir.Add(DisciplinaSaveDB)
        Next
    End Sub

    ''' <summary>
    ''' Reloads one student's disciplines and keeps only the rows whose key was recorded by the
    ''' parameterless overload, so every student gets the same discipline selection.
    ''' </summary>
    Private Sub GetDisciplinasImprimir(ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal IDEscola As Integer)
        _DSDisciplinas = New DataSet
        _DSDisciplinas.Tables.Add(ServicoHabilitacoes.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola, _CodigoEscolaMISI, ""))

        Dim _LRowsRemove As New List(Of DataRow)

        For Each row As DataRow In _DSDisciplinas.Tables(0).Rows
            Dim DisciplinaSaveDB As String = row.Try("Pk_Disciplina", 0) & "##" & row.Try("FkComponenteFormacao", 0)
            If Not _LDisciplinasImprimir.Contains(DisciplinaSaveDB) Then
                _LRowsRemove.Add(row)
            End If
        Next

        ' Rows are removed after the scan because the rows collection cannot change while it is
        ' being enumerated.
        For Each _rowCode As DataRow In _LRowsRemove
            _DSDisciplinas.Tables(0).Rows.Remove(_rowCode)
        Next
        _DSDisciplinas.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Builds and exports one student's report: it fetches the record rows, formats the FCT, PAP
    ''' and course average from the enrolment's Habilitacao, optionally filters rows by date and
    ''' fills in final grades, then fills the template's formula fields and adds the exported stream
    ''' to _ListaPDF.
    ''' </summary>
    Private Sub GeraRelatorio(ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal IDMatriculaAluno As Integer)
        ' Obtêm-se os dados relativos ao aluno
        Dim i As New InovarProfissionalDAL.DALIDENT.IdentAluno(IDAluno)
        Dim DataInicio As Date, DataFim As Date
        ' Obtêm-se os dados
        Dim dt As DataTable = Me.ServicoImpressoes.ImprimirRegistoIndividual(IDAluno, i.Nome, i.NumeroProcesso, IDTurma, Me._IDDaEscola, _TipoImpressao, Me._ConfigOrdemNAturalModulos, _AnoCurricular123, _CodigoEscolaMISI, _DSDisciplinas)

        ' The row count is used as a condition, so a student with no rows adds no stream at all.
        If dt.Rows.Count Then
            Dim Fct As String = ""
            Dim FCTNumero As Double = 0.0
            Dim DataFCT As String = ""
            Dim PapCurso As String = ""
            Dim DataPAP As String = ""
            Dim MediaCurso As String = ""
            Dim ExibirTextoFinal As Boolean = True

            ' Loaded by enrolment; when no record exists, FCT, PAP and average stay empty and
            ' ExibirTextoFinal stays True.
            Dim h As New Habilitacao(Habilitacao.Columns.Fk_Matricula, IDMatriculaAluno)
            If Not h.IsNew Then
                If h.FctHasValue Then
                    Dim NFct As String = ""
                    ' The grade text is split on the comma: "14,5" gives "14" and "5", written as
                    ' the words for 14, then " vírgula ", then the words for 5. Three or more
                    ' parts leave the words empty.
                    Dim strFCT As String() = Split(h.Fct, ",")
                    If strFCT.Length = 1 Then
                        NFct = Me.ServicoUtil.PorExtenso2(strFCT(0))
                    ElseIf strFCT.Length = 2 Then
                        NFct = Me.ServicoUtil.PorExtenso2(strFCT(0)) & " vírgula " & Me.ServicoUtil.PorExtenso2(strFCT(1))
                    End If
                    ' FCTNumero keeps the numeric grade; later a value of 0 keeps the FCT text out
                    ' of the module rows.
                    FCTNumero = h.Fct
                    Fct = h.Fct & "( " & NFct & " )"
                    DataFCT = Me.ServicoFCT.DaDataClassificacaoFinalFCT(_IDDaEscola, IDAluno, IDTurma)
                End If
                If h.PapHasValue Then
                    Dim NPap As String = ""
                    Dim strPAP As String() = Split(h.Pap, ",")
                    If strPAP.Length = 1 Then
                        NPap = Me.ServicoUtil.PorExtenso2(strPAP(0))
                    ElseIf strPAP.Length = 2 Then
                        NPap = Me.ServicoUtil.PorExtenso2(strPAP(0)) & " vírgula " & Me.ServicoUtil.PorExtenso2(strPAP(1))
                    End If
                    PapCurso = h.Pap & "( " & NPap & " )"
                    DataPAP = Me.ServicoHabilitacoes.DaDataNotaPAPAlunoTurma(IDAluno, IDTurma)
                End If

                ' The dialog option chooses between the DL139 average fields and the regular ones;
                ' both branches build the same text shape.
                If _MediaCursoDL139 Then
                    If h.MediaCurso_DecLei139HasValue Then
                        Dim NMediaCurso As String = ""
                        Dim strNotaMediaCurso As String() = Split(h.MediaCurso_DecLei139, ",")
                        NMediaCurso = ""

                        ' Any positive average sets ExibirTextoFinal to False; for example 15,2
                        ' gives "15,2( <words> vírgula <words> ) valores".
                        If h.MediaCurso_DecLei139 > 0 Then ExibirTextoFinal = False
                        If strNotaMediaCurso.Length = 1 Then
                            NMediaCurso = Me.ServicoUtil.PorExtenso2(strNotaMediaCurso(0))
                        ElseIf strNotaMediaCurso.Length = 2 Then
                            NMediaCurso = Me.ServicoUtil.PorExtenso2(strNotaMediaCurso(0)) & " vírgula " & Me.ServicoUtil.PorExtenso2(strNotaMediaCurso(1))
                        End If
                        MediaCurso = h.MediaCurso_DecLei139 & "( " & NMediaCurso & " ) valores"

                    End If

                    ' The access points are appended only when points were requested and a value
                    ' exists, for example " (152 pontos)".
                    If _MediaEmPontos AndAlso h.MediaAcessoES_DecLei139HasValue Then
                        MediaCurso = MediaCurso & " (" & h.MediaAcessoES_DecLei139 & " pontos)"
                    End If


                Else
                    If h.MediaCursoHasValue Then
                        Dim NMediaCurso As String = ""
                        Dim strNotaMediaCurso As String() = Split(h.MediaCurso, ",")
                        NMediaCurso = ""

                        If h.MediaCurso > 0 Then ExibirTextoFinal = False
                        If strNotaMediaCurso.Length = 1 Then
                            NMediaCurso = Me.ServicoUtil.PorExtenso2(strNotaMediaCurso(0))
                        ElseIf strNotaMediaCurso.Length = 2 Then
                            NMediaCurso = Me.ServicoUtil.PorExtenso2(strNotaMediaCurso(0)) & " vírgula " & Me.ServicoUtil.PorExtenso2(strNotaMediaCurso(1))
                        End If
                        MediaCurso = h.MediaCurso & "( " & NMediaCurso & " ) valores"

                    End If

                    If _MediaEmPontos AndAlso h.MediaAcessoESHasValue Then
                        ' Same points suffix as the DL139 branch, taken from the regular access
                        ' field.
                        MediaCurso = MediaCurso & " (" & h.MediaAcessoES & " pontos)"
                    End If

                End If



            End If

            ' Date filtering and final-grade text are applied only for print type 3.
            If _TipoImpressao = 3 Then
                ' The explicit date range takes precedence; otherwise the school year from the
                ' start of the first term to the end of the third is used.
                If _NotasAnoLectivoActual Or _EntreDatas Then
                    If _EntreDatas Then
                        DataInicio = _Data_Inicio
                        DataFim = _Data_Fim
                    Else
                        DataInicio = Me._AnoLectivoInicio1Periodo
                        DataFim = Me._AnoLectivoFim3Periodo
                    End If

                    ' A temporary sequence column lets rows be found again after the scan, since
                    ' deleting during the For Each would break the enumeration.
                    dt.Columns.Add("ID", GetType(Integer))
                    dt.AcceptChanges()

                    Dim iteraso As Integer = 0
                    Dim _LRowsRemove As New List(Of Integer)

                    For Each row As DataRow In dt.Rows
                        iteraso = iteraso + 1
                        row("ID") = iteraso

                        ' Rows with a blank date are always kept; a row dated 15 July when the
                        ' range starts on 1 September is marked for removal.
                        If Trim(row("Data")) <> "" Then
                            If CDate(row("Data")) < DataInicio Or CDate(row("Data")) > DataFim Then
                                _LRowsRemove.Add(iteraso)
                            End If
                        End If
                        row.AcceptChanges()
                    Next

                    For iDeleteRows As Integer = 0 To _LRowsRemove.Count - 1
                        ' Each marked row is found by its sequence number, deleted and accepted so
                        ' it leaves the table before the export.
                        For Each _rowCode As DataRow In dt.Select("ID = " & _LRowsRemove(iDeleteRows) & " ")
                            _rowCode.Delete()
                            _rowCode.AcceptChanges()
                        Next
                    Next
                End If

                For Each row As DataRow In dt.Rows
                    ' Matches the record row to its discipline by full name, doubling single
                    ' quotes for the Select filter, so "d'Arte" becomes "d''Arte".
                    For Each _rowCode As DataRow In _DSDisciplinas.Tables(0).Select("NomeExtenso = '" & CStr(row("Disciplina")).Replace("'", "''") & "'")
                        ' Rows matching discipline key 323 take the FCT text instead of the
                        ' discipline's own grade, and only when FCTNumero is not zero.
                        If CInt(_rowCode("PK_Disciplina")) = 323 Then
                            If FCTNumero <> 0.0 Then
                                row("ClassificacaoFinal") = Fct
                                row.AcceptChanges()
                            End If
                        Else
                            ' A zero final grade leaves the row's classification unchanged;
                            ' otherwise for example 16 becomes "16( <words for 16> )".
                            If CInt(_rowCode("ClassificacaoFinal")) <> 0 Then
                                row("ClassificacaoFinal") = CStr(_rowCode("ClassificacaoFinal")) & "( " & Me.ServicoUtil.PorExtenso2(_rowCode("ClassificacaoFinal")) & " )"
                                row.AcceptChanges()
                            End If
                        End If
                    Next
                Next

            End If
            Dim Curso As String = Me.ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

            Dim rpt As ReportDocument = Nothing

            ' Four templates: the rubric column option picks the P013a or P013 family, and the
            ' enrolment notes option picks the OBS variant.
            If _SemColunaRubrica Then
                If _OBSMatricula Then
                    rpt = New P013a_Registo_Individual_OBS
                Else
                    rpt = New P013a_Registo_Individual
                End If
            Else
                If _OBSMatricula Then
                    rpt = New P013_Registo_Individual_OBS
                Else
                    rpt = New P013_Registo_Individual
                End If
            End If

            'Colocar Linhas em branco
            If dt.Rows.Count = 0 Then
                ' After date filtering the table may be empty, so one placeholder row with the
                ' student's name and process number keeps the report printable; the eight values
                ' must follow the table's column order.
                dt.Rows.Add(i.Nome, i.NumeroProcesso, "", "", "", "", 0, "")
                dt.AcceptChanges()
            End If

            Dim Stream As IO.Stream = Nothing
            Using (rpt)

                ' Subreports 0 and 1 both get the logos table; subreport 0 later gets the school
                ' name and subreport 1 the footer fields.
                rpt.Database.Tables(0).SetDataSource(dt)
                rpt.Subreports(0).Database.Tables(0).SetDataSource(Me._LogotiposRelatoriosDataTable)
                rpt.Subreports(1).Database.Tables(0).SetDataSource(Me._LogotiposRelatoriosDataTable)

                Dim Freguesia As String = ""
                Dim Concelho As String = ""
                If i.Id_NaturalidadeHasValue Then
                    ' N.º 139 Adenda
                    Dim cc_Freguesia As String = Me.ServicoUtil.DaCodFreguesia(Utils.VerificaCampoNuloVemDaBaseDados(i.Id_Naturalidade, 0))
                    ' The first four characters of the parish code form the municipality code, for
                    ' example "110601" gives "1106".
                    Dim cc_Concelho As String = Mid(cc_Freguesia, 1, 4)
                    Freguesia = (New InovarDal.DALMISI.Freguesias_Misi(Me.ServicoUtil.DaIDFreguesia(cc_Freguesia))).Freguesia
                    Concelho = (New InovarDal.DALMISI.Concelhos_Misi(Me.ServicoUtil.DaIDConcelho(cc_Concelho))).Concelho
                End If

                Dim TIdentificacao As String = ""
                Dim NIdentificacao As String = ""
                If i.Id_TipoDocIdentHasValue Then
                    TIdentificacao = Me.ServicoUtil.DaTipoIdentificacao(i.Id_TipoDocIdent, False)
                End If
                ' The other identity document number is used only when it is not a database null.
                If i.OutroDocIdent IsNot DBNull.Value Then
                    NIdentificacao = i.OutroDocIdent
                End If

                ' Text values go into formula fields as single-quoted literals, passed through
                ' FazTexto first where the value may contain free text.
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(Me._EscolaNomeEscolaImpressao) & "'"
                rpt.DataDefinition.FormulaFields("NomeCurso").Text = "'" & FazTexto(Curso) & "'"
                rpt.DataDefinition.FormulaFields("Nome").Text = "'" & FazTexto(i.Nome) & "'"
                rpt.DataDefinition.FormulaFields("DataNascimento").Text = "'" & i.Nascimento & "'"
                rpt.DataDefinition.FormulaFields("TipoIdentificacao").Text = "'" & TIdentificacao & "'"
                rpt.DataDefinition.FormulaFields("NumeroIdentificacao").Text = "'" & NIdentificacao & "'"
                rpt.DataDefinition.FormulaFields("NomePai").Text = "'" & FazTexto(i.Pai) & "'"
                rpt.DataDefinition.FormulaFields("NomeMae").Text = "'" & FazTexto(i.Mae) & "'"
                rpt.DataDefinition.FormulaFields("Freguesia").Text = "'" & FazTexto(Freguesia) & "'"
                rpt.DataDefinition.FormulaFields("Concelho").Text = "'" & FazTexto(Concelho) & "'"
                rpt.DataDefinition.FormulaFields("IdentifFCT").Text = "'" & FazTexto(Me.ServicoHabilitacoes.DaNomeEmpresaFCT(IDTurma, IDAluno)) & "'"
                rpt.DataDefinition.FormulaFields("DataFCT").Text = "'" & DataFCT & "'"
                rpt.DataDefinition.FormulaFields("ClassificacaoFinalFCT").Text = "'" & Fct & "'"
                rpt.DataDefinition.FormulaFields("IdentifPAT").Text = "'" & FazTexto(Me.ServicoHabilitacoes.DaNomeProjectoPAP(IDTurma, IDAluno)) & "'"
                rpt.DataDefinition.FormulaFields("DataPAT").Text = "'" & DataPAP & "'"
                rpt.DataDefinition.FormulaFields("ClassificacaiFinalPAT").Text = "'" & PapCurso & "'"
                rpt.DataDefinition.FormulaFields("ClassificacaoFinalCurso").Text = "'" & MediaCurso & "'"
                rpt.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & Me._EscolaNomeCargoOrgaoGestao & "'"
                If _AssinaturaDTDisciplinas Then
                    rpt.DataDefinition.FormulaFields("AssinaturaDisciplinas").Text = "'" & "O(a) Diretor(a) de Turma" & "'"
                End If

                rpt.DataDefinition.FormulaFields("CargoDireccaoFinal").Text = "'" & Me._EscolaNomeCargoOrgaoGestaoFinal & "'"
                ' Boolean options are concatenated as the text True or False, which the formula
                ' reads as a boolean literal.
                rpt.DataDefinition.FormulaFields("MostraPaginacao").Text = "" & _ImpPaginacao & ""
                rpt.DataDefinition.FormulaFields("LinhasCoresAlternadas").Text = "" & _LinhaModulosCorAlternada & ""
                rpt.DataDefinition.FormulaFields("MostraFCT").Text = "" & _MostraFCT & ""
                rpt.DataDefinition.FormulaFields("MostraPAP").Text = "" & _MostraPAP & ""
                rpt.DataDefinition.FormulaFields("MostraObservacoes").Text = "" & _MostraObservacoes & ""
                ' The formula named EscondeTextoFinal receives ExibirTextoFinal, which is False
                ' whenever a positive course average was found.
                rpt.DataDefinition.FormulaFields("EscondeTextoFinal").Text = "" & ExibirTextoFinal & ""

                If _OBSMatricula Then
                    Dim txtObs As String = New MatriculaServiceNew().GetObservacoesMatriculas_ParaReports(IDAluno, IDTurma)
                    ' Enrolment notes are converted with ToCrystal before being assigned, unlike
                    ' the other text fields.
                    rpt.DataDefinition.FormulaFields("ObservacoesMatricula").Text = txtObs.ToCrystal(True)
                End If

                If _EntreDatas Then
                    ' The date range is shown only when explicit dates were chosen, not for the
                    ' current school year option.
                    rpt.DataDefinition.FormulaFields("DataDeXaY").Text = "' (de " & _Data_Inicio.ToShortDateString & " a " & _Data_Fim.ToShortDateString & ")'"
                End If
                rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P013'"
                rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(_LicenciadoNosRelatorios) & "'"
                rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(_NomeEmpresaNosRelatorios) & "'"
                rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

                ' The Word or PDF choice here must match how MostraResultado packages the streams.
                If _ImpWord Then
                    Stream = rpt.ExportToStream(ExportFormatType.WordForWindows)
                Else
                    Stream = rpt.ExportToStream(ExportFormatType.PortableDocFormat)
                End If

                If Stream IsNot Nothing Then
                    _ListaPDF.Add(Stream)
                End If
            End Using
        End If
    End Sub

    Private _TodosAlunos As Boolean = False

    Private _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' Runs after the task: a stored error is printed and stops here, an empty stream list gives a
    ''' warning, and otherwise the streams are packaged and delivered.
    ''' </summary>
    Private Sub MostraResultado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        If _ListaPDF.Count = 0 Then
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' Word output is zipped with one .doc entry per student, while PDF output is merged into a
        ' single document, with _TodosAlunos passed to the merge.
        If _send Then
            If _ImpWord Then
                SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "Registo_Individual.zip", InovarMais.Core.Shared.DownloadContentType.Zip)
            Else
                SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, _TodosAlunos), "Registo_Individual.pdf", InovarMais.Core.Shared.DownloadContentType.PDF)
            End If
        Else
            If _ImpWord Then
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".doc"), "Modulos_Atraso_Turma", ".zip", InovarMais.Core.Shared.DownloadContentType.Zip))
            Else
                Bus.Publish(New Msg.ImprimeRelatorio(SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, _TodosAlunos), "Modulos_Atraso_Turma", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
            End If
        End If
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Filled in Print from the session and application on every run before the dialog opens.
    ''' </summary>
    Private _AnoLectivoInteiro As Integer = 0
    Private _IDDaEscola As Integer = 0
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _AnoLectivoInicio1Periodo As Date = Nothing
    Private _AnoLectivoFim3Periodo As Date = Nothing
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _EscolaNomeCargoOrgaoGestao As String = ""
    Private _EscolaNomeCargoOrgaoGestaoFinal As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False

    ''' <summary>
    ''' Print type chosen in the dialog; only the value 3 enables date filtering and final-grade
    ''' text in GeraRelatorio.
    ''' </summary>
    Private _TipoImpressao As Integer = 0
    Private _NotasAnoLectivoActual As Boolean = False
    Private _EntreDatas As Boolean = False
    Private _Data_Inicio As Date = Nothing
    Private _Data_Fim As Date = Nothing

    ''' <summary>
    ''' Variavel para controlar de possui FCT
    ''' </summary>
    ''' <remarks></remarks>
    Private _MostraFCT As Boolean = True

    ''' <summary>
    ''' Variavel para controlar de possui PAP
    ''' </summary>
    ''' <remarks></remarks>
    Private _MostraPAP As Boolean = True

    ''' <summary>
    ''' Variavel para controlar de possui Observaçoes
    ''' </summary>
    ''' <remarks></remarks>
    Private _MostraObservacoes As Boolean = True

    ''' <summary>
    ''' Mostrar com Zebra os Modulos
    ''' </summary>
    ''' <remarks></remarks>
    Private _LinhaModulosCorAlternada As Boolean = True

    Private _CodigoEscolaMISI As String = ""

    ''' <summary>
    ''' Mostrar Observações Matricula
    ''' </summary>
    ''' <remarks></remarks>
    Private _OBSMatricula As Boolean = False

    ''' <summary>
    ''' Quando o Aluno tem mais que 1 Turma a seguir a assinatura do Diretor de turma tem que ter a Opção de escolher qual dos Diretor
    ''' de Turma deverá colocar a Assinatura
    ''' </summary>
    ''' <remarks></remarks>
    Private _AssinaturaDTDisciplinas As Boolean = False

    ''' <summary>
    ''' Neste Relatório só deve aparecer e ser em uso pelos doutores das escolas pós ministrial de acesso ao ensino superior
    ''' </summary>
    ''' <remarks></remarks>
    Private _MediaEmPontos As Boolean = False

    Private _TipoChefeServicosAdministrativos As String = ""

    Private _MenuRelatoriosVariosAlunos As Boolean = False

    Private _ListaFKSAlunos As New List(Of Integer)

    ''' <summary>
    ''' Records one access log for the given students, listing the sensitive fields this report
    ''' prints, the caller's IP, the report name and the session user.
    ''' </summary>
    Private Sub SaveRGPD(ByVal LFKAlunos As List(Of Integer))
        Dim lFieldsRGPD As New List(Of String) From {
            "Data Nascimento",
            "Número Identificação",
            "Nome Pai",
            "Nome Mãe",
            "Freguesia Naturalidade",
            "Concelho Naturalidade"
        }

        ' Each student key is turned into a log entity, so a list of several students produces a
        ' single log naming them all.
        Dim lEnties As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim ltLogs As New List(Of RGPD_Log)
        ' The report name combines the short and long names, for example the button text, "-",
        ' then the tooltip text.
        Dim nome_relatorio As String = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio

        ltLogs.Add(RGPD_Helper.BuildLog(_IP, nome_relatorio, lEnties, lFieldsRGPD, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If ltLogs.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(ltLogs)
        End If

    End Sub
End Class
