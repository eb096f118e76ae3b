' Builds the individual school-record report as a PDF for the Profissional teaching level. A click
' opens an options dialog. Its callback, VerificaImprimeMapa013, copies the chosen options and the
' school settings into fields, then asks whether to print one student (ImprimeSoUm) or every
' student of the class (ImprimeTodos and AbreProgressTodos). Both paths log access to personal
' data through SaveRGPD and then run ImprimeMapa013 as an async task. That task reads the current
' student from _PKAluno and _IDMatriculaAluno, fills a Crystal Reports document and appends its
' PDF stream to _ListaPDF. MostraResultado runs when the task ends and shows the stored error,
' warns that nothing was produced, or merges the streams and delivers them.
Imports System.Collections.Generic
Imports InovarServices.EnsinoBasico
Imports Newtonsoft.Json
Imports InovarServices
Imports InovarProfissionalDAL
Imports i9.Services.AtividadesExtra
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient
Imports System.Xml

Public Class P013DT
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Sub New(ByVal nomeMenu As String, Optional ByVal bt_text As String = "P013DT")
        Me.NomeOriginalBotao = bt_text
        ' The visible caption comes from the school service, which receives the menu name and the
        ' button's base text. NomeOriginalBotao is set first so that this call can read it.
        Me.ButtonText = New DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, bt_text)
        Me.ButtonToolTip = "Registo Individual do Percurso Escolar (Livro de Termos)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' Controls delivery in MostraResultado: True downloads the PDF, False publishes it on the bus.
    ''' MostraResultado resets it to True after every run, so a Print(False) call affects only the
    ''' one run it starts.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property
    ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value maps to False, so callers are told that this report
            ' needs none of the shared report data.
            Dim toret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rdn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                toret(rdn) = False
            Next
            Return toret
        End Get
    End Property
    ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property
    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            ' Holds only the merged PDF of the most recent successful run, set in MostraResultado.
            ' It is Nothing until then.
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        ' The dialog opens only for users for whom E_INOVAR() returns False. For other users the
        ' click does nothing.
        If (Not SessionHelper.GetFromSession().User.E_INOVAR()) Then
            Dim InfoSession = EnsinoBasico.SessionHelper.GetFromSession
            ' The class comes from the session's report context. The dialog is populated for it,
            ' and ImprimeTodos later lists its students.
            _IDTurma = InfoSession.Report.FK_Turma

            Dim f As New EnsinoBasico.JEscolherDadosP013
            f.PopulateForm(_IDTurma)
            ' The dialog calls VerificaImprimeMapa013 with its chosen options. All further work
            ' starts from that callback.
            f.PodeImprimir = AddressOf VerificaImprimeMapa013
            f.ShowDialog()
        End If
    End Sub

#Region "Variáveis P13DT"
    ''' <summary>
    ''' These service instances are created once per button and are reused by every student printed
    ''' in a batch.
    ''' </summary>
    ReadOnly ServicoImpressoes As New DAL.ImpressoesService
    ReadOnly ServicoHabilitacoes As New DAL.HabilitacaoService
    ReadOnly ServicoUtil As New DAL.UtilService
    ReadOnly ServicoCurso As New DAL.CursoService
    ReadOnly ServicoMatricula As New DAL.MatriculaService
    ReadOnly ServicoTurma As New DAL.TurmaService
    ReadOnly ServicoFCT As New DAL.FCTService


    Dim _TipoMapa As Integer = 0  '1-Insucesso/Absentismo , 0-Classificação/Faltas
    Dim _ImprimeNotasAnoLectivoActual As Boolean = False
    Dim _ImprimeEntreDatas As Boolean = False
    Dim _EntreDatasInicio As DateTime = Nothing
    Dim _EntreDatasFim As DateTime = Nothing
    Dim _PKAluno As Integer = 0
    Dim _IDTurma As Integer = 0
    Dim _IDMatriculaAluno As Integer = 0
    Dim _NomeCurso As String = ""
    ''' <summary>
    ''' Replaced with an empty list each time the dialog is confirmed. Each ImprimeMapa013 call
    ''' appends one stream, and MostraResultado merges them in order.
    ''' </summary>
    Dim _ListaPDF As New List(Of IO.Stream)
    Dim _IDDaEscola As Integer = 0

    Dim _ConfigOrdemNAturalModulos As Boolean = False

    Dim _LogotiposRelatoriosDataTable As New DataTable

    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _EscolaNomeCargoOrgaoGestao As String = ""
    Dim _EscolaNomeCargoOrgaoGestaoFinal As String = ""

    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False


    Dim _AnoLectivoInicio1Periodo As Date = Nothing
    Dim _AnoLectivoFim3Periodo As Date = Nothing
    Dim _ImpPaginacao As Boolean = True
    Dim _SemColunaRubrica As Boolean = False
    Dim _MediaCursoDL139 As Boolean = False
    Dim _AnoCurricular123 As Boolean = False
    Private _IP As String = ""
    Private _LinhaModulosCorAlternada As Boolean = True

    Dim _CodigoEscolaMISI As String = ""

    Dim _OBSMatricula As Boolean = False
    Dim _TodosAlunos As Boolean = False
    Dim _AssinaturaDTDisciplinas As Boolean = False
    Dim _MediaEmPontos As Boolean = False
#End Region

    Private Sub VerificaImprimeMapa013(Tipo As Integer, NotasAnoLectivoActual As Boolean, EntreDatas As Boolean,
                                       Data_Inicio As Date, Data_Fim As Date, AssinaturaDC As Boolean,
                                       ImpPaginacao As Boolean, SemColunaRubrica As Boolean, MediaCursoDL139 As Boolean,
                                       LinhaModulosCorAlternada As Boolean, OBSMatricula As Boolean, AssinaturaDTDisciplinas As Boolean,
                                       MediaEmPontos As Boolean)

        Dim InfoSession = EnsinoBasico.SessionHelper.GetFromSession
        Dim infoapp = EnsinoBasico.ApplicationHelper.GetFromApplication

        ' The dialog's values are copied into fields because ImprimeMapa013 runs later as an async
        ' task and reads only these fields, not parameters.
        _TipoMapa = Tipo  '1-Insucesso/Absentismo , 0-Classificação/Faltas 
        _ImprimeNotasAnoLectivoActual = NotasAnoLectivoActual
        _ImprimeEntreDatas = EntreDatas
        _EntreDatasInicio = Data_Inicio
        _EntreDatasFim = Data_Fim
        _ListaPDF = New List(Of IO.Stream)
        _IDDaEscola = infoapp.Escola.ID

        _ConfigOrdemNAturalModulos = infoapp.Config_profissional.ConfigOrdemNAturalModulos
        _LogotiposRelatoriosDataTable = infoapp.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = infoapp.Escola_Profissional.NomeImpressao

        ' With AssinaturaDC the first signature line shows the course-director wording.
        ' CargoDireccaoFinal, set at 158, always keeps the school's management-body type.
        If AssinaturaDC Then
            _EscolaNomeCargoOrgaoGestao = "O(a) Diretor(a) de Curso"
        Else
            _EscolaNomeCargoOrgaoGestao = infoapp.Escola.TipoOrgaoGestao
        End If

        _LicenciadoNosRelatorios = infoapp.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = infoapp.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = infoapp.Config_profissional.MostraLicencaNosRelatorios

        _IDTurma = InfoSession.Report.FK_Turma
        _AnoLectivoInicio1Periodo = InfoSession.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        _AnoLectivoFim3Periodo = InfoSession.AnoLectivoProfissional.AnoLectivoFim3Periodo

        _EscolaNomeCargoOrgaoGestaoFinal = infoapp.Escola.TipoOrgaoGestao
        _ImpPaginacao = ImpPaginacao

        _SemColunaRubrica = SemColunaRubrica

        _MediaCursoDL139 = MediaCursoDL139
        _AnoCurricular123 = infoapp.Config_profissional.AnoCurricular123

        ' The caller's IP is stored for the personal-data log written by SaveRGPD.
        _IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        _LinhaModulosCorAlternada = LinhaModulosCorAlternada
        _CodigoEscolaMISI = infoapp.Escola_Profissional.CodigoMISI
        _OBSMatricula = OBSMatricula
        _AssinaturaDTDisciplinas = AssinaturaDTDisciplinas
        _MediaEmPontos = MediaEmPontos

        ' A Yes answer prints every student of the class, and a No answer prints only the student
        ' chosen in the session.
        MyMsg.YN("Imprimir para todos os Alunos da Turma?", "Impressões",
                 AddressOf ImprimeTodos,
                 AddressOf ImprimeSoUm)

    End Sub

    Private Sub ImprimeSoUm()
        Dim infoSession = EnsinoBasico.SessionHelper.GetFromSession

        _TodosAlunos = False
        ' A key of 0 means no student is selected in the session. The run stops with a warning
        ' before any log is written or task started.
        If infoSession.Report.FK_Aluno = 0 Then
            MyMsg.W("Não indicou o(a) aluno(a) a imprimir.", "Impressões")
            Exit Sub
        Else
            Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(infoSession.Report.FK_Turma)
            _PKAluno = infoSession.Report.FK_Aluno
            ' ImprimeMapa013 reads these fields, so they must be set before the task starts.
            _IDMatriculaAluno = infoSession.Report.FK_Matricula
            _NomeCurso = NomeCurso

            ' The access log is written before the report is generated, for the one selected
            ' student.
            SaveRGPD(System.Linq.Enumerable.ToList(Of Integer)(New Integer() {_PKAluno}))

            ' The True argument makes ImprimeMapa013 clear the previous error itself and mark the
            ' task finished in its Finally block.
            StartAsyncTask(AddressOf ImprimeMapa013, True, AddressOf MostraResultado, 300, "", Nothing)
        End If
    End Sub

    Private Sub ImprimeTodos()
        _NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)

        _TodosAlunos = True
        ' Unlike ImprimeSoUm, the task here is AbreProgressTodos. It loops over the class and
        ' marks the task finished once, after the last student.
        StartAsyncTask(AddressOf AbreProgressTodos, AddressOf MostraResultado, 300, "", Nothing)
    End Sub

    ''' <summary>
    ''' Shared error text. An empty value means success. A failure in ImprimeMapa013 or in the loop
    ''' stores the exception text here, and MostraResultado shows it instead of the PDF.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    Private Sub AbreProgressTodos()
        _ErroBarraProgresso = ""

        Try
            Dim LMatriculas = ServicoTurma.DaListaAlunosTurma(_IDTurma)

            ' Student keys are made distinct, so a student with several enrolments in the class
            ' appears only once in the access log.
            Dim LFKAlunos As List(Of Integer) = System.Linq.Enumerable.ToList(System.Linq.Enumerable.Distinct(Of Integer)(System.Linq.Enumerable.Select(LMatriculas, Function(x) x.FK_Aluno)))
            If LFKAlunos.Count > 0 Then SaveRGPD(LFKAlunos)

            ' Each pass overwrites the shared student and enrolment fields before calling
            ' ImprimeMapa013, which reads them. A failing student does not stop the loop because
            ' ImprimeMapa013 catches its own errors. A later error replaces an earlier one in
            ' _ErroBarraProgresso.
            For Each m In LMatriculas
                _PKAluno = m.FK_Aluno
                _IDMatriculaAluno = m.IDMatricula

                ' False tells ImprimeMapa013 not to clear the error or finish the task, because
                ' this loop owns both.
                ImprimeMapa013(False)
            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString

        Finally
            SetAsyncTaskAsFinished()

        End Try
    End Sub

    Private _pdf As Byte()
    Private Sub ImprimeMapa013(ByVal SoUmAluno As Object)
        ' The error is cleared only in single-student mode, so errors from earlier students in a
        ' batch are kept.
        If CBool(SoUmAluno) Then _ErroBarraProgresso = ""

        Try
            Dim tabelamestra_IDENT As New DataTable
            Dim Dt_Return As DateTime
            Dim Dt2_Return As DateTime
            Dim mstream As IO.Stream = Nothing

            'INICIO Ident
            Dim obj_IdentAluno = New DALIDENT.IdentAluno(_PKAluno)

            'INICIO Definição de DisciplinasHabilitações
            Dim IDMatriculaMultiplaMatriculaAgrupada As String = ""
            ' Item1 tells whether the student has grouped enrolments in this class. Only then is
            ' Item2 passed on as the grouped enrolment identifier. Otherwise an empty string is
            ' passed.
            Dim LAgrupadas = New DAL.MatriculaServiceNew().CheckMultiplaMatricTurma_GetAgrupMatricula(_IDTurma, _PKAluno)
            If LAgrupadas.Item1 Then IDMatriculaMultiplaMatriculaAgrupada = LAgrupadas.Item2

            Dim dsDisciplinasHabilitacoes As New DataSet
            dsDisciplinasHabilitacoes.Tables.Add(ServicoHabilitacoes.DaListaDisciplinasHabilitacoesDataTable(_IDTurma, _PKAluno, _IDDaEscola, _CodigoEscolaMISI, IDMatriculaMultiplaMatriculaAgrupada))
            ' The master table holds one row per discipline or module line of the record. It is
            ' built from the student's identity, the class, the map type and the disciplines table
            ' loaded just above.
            tabelamestra_IDENT = ServicoImpressoes.ImprimirRegistoIndividual(_PKAluno, obj_IdentAluno.Nome, obj_IdentAluno.NumeroProcesso, _IDTurma, _IDDaEscola, _TipoMapa, _ConfigOrdemNAturalModulos, _AnoCurricular123, _CodigoEscolaMISI, dsDisciplinasHabilitacoes)
            'FIM Incio Definição de DisciplinasHabilitações

            If tabelamestra_IDENT.Rows.Count = 0 Then Exit Sub

            Dim FCTAluno As String = ""
            Dim FCTAlunoClassificacaoFinal As Double = 0
            Dim FCTAlunoDataNotaFinal As String = ""

            Dim PAPAluno As String = ""
            Dim PAPAlunoDataNotaFinal As String = ""

            Dim NotasFinais = ""
            ' The qualification record is looked up by enrolment. When none exists (IsNew), the
            ' FCT, PAP and final-grade texts stay empty and PerfAprov stays True.
            Dim objHabilitacao As New DAL.Habilitacao(DAL.Habilitacao.Columns.Fk_Matricula, _IDMatriculaAluno)
            Dim PerfAprov As Boolean = True

            If (objHabilitacao.IsNew) Then
                '''''FICHA HABILITAÇÃO VAZIA!!!
            Else
                'FCT
                Dim ClassificacaoExt As String = ""

                If objHabilitacao.FctHasValue Then

                    ' A grade such as "14,5" splits into {"14","5"}. The text becomes
                    ' PorExtenso2(14) + " vírgula " + PorExtenso2(5). A whole number uses one
                    ' PorExtenso2 call. Three or more parts leave the text empty.
                    Dim A As String() = Strings.Split(objHabilitacao.Fct, ",")
                    If A.Length() = 1 Then
                        ClassificacaoExt = ServicoUtil.PorExtenso2(CInt(A(0)))
                    ElseIf A.Length() = 2 Then
                        ClassificacaoExt = ServicoUtil.PorExtenso2(CInt(A(0))) + " vírgula " + ServicoUtil.PorExtenso2(CInt(A(1)))
                    End If

                    FCTAlunoClassificacaoFinal = objHabilitacao.Fct
                    ' The stored value is followed by its spelled-out form in parentheses, for
                    ' example "14,5( … )". ClassificacaoFinalFCT uses this text, and disciplines
                    ' with key 323 also use it when type 3 maps are filled.
                    FCTAluno = objHabilitacao.Fct & "( " & ClassificacaoExt & " )"

                    FCTAlunoDataNotaFinal = ServicoFCT.DaDataClassificacaoFinalFCT(_IDDaEscola, _PKAluno, _IDTurma)
                End If
                'FimFCT

                'PAP
                If objHabilitacao.PapHasValue Then

                    ' Reset so that the FCT text spelled out above cannot carry over when the PAP
                    ' value has an unexpected shape.
                    ClassificacaoExt = ""

                    Dim A As String() = Strings.Split(objHabilitacao.Pap, ",")
                    If A.Length() = 1 Then
                        ClassificacaoExt = ServicoUtil.PorExtenso2(CInt(A(0)))
                    ElseIf A.Length() = 2 Then
                        ClassificacaoExt = ServicoUtil.PorExtenso2(CInt(A(0))) + " vírgula " + ServicoUtil.PorExtenso2(CInt(A(1)))
                    End If

                    PAPAluno = objHabilitacao.Pap & "( " & ClassificacaoExt & " )"
                    PAPAlunoDataNotaFinal = ServicoHabilitacoes.DaDataNotaPAPAlunoTurma(_PKAluno, _IDTurma)
                End If
                'Fim PAP

                If _MediaCursoDL139 Then
                    'MediaCurso_DecLei139
                    If objHabilitacao.MediaCurso_DecLei139HasValue Then
                        'Verifica Valor Extenso
                        Dim ClassificacaoInt As String() = Strings.Split(objHabilitacao.MediaCurso_DecLei139, ",")
                        ClassificacaoExt = ""

                        ' Any final average above zero sets PerfAprov to False. PerfAprov is
                        ' passed to the EscondeTextoFinal formula, so the final text is hidden
                        ' only when there is no positive average.
                        If CDbl(objHabilitacao.MediaCurso_DecLei139) > 0 Then
                            PerfAprov = False  'Nota (Em Números, Valor superior a 0)
                        End If

                        If ClassificacaoInt.Length() = 1 Then
                            ClassificacaoExt = ServicoUtil.PorExtenso2(CInt(ClassificacaoInt(0)))
                        ElseIf ClassificacaoInt.Length() = 2 Then
                            ClassificacaoExt = ServicoUtil.PorExtenso2(CInt(ClassificacaoInt(0))) + " vírgula " + ServicoUtil.PorExtenso2(CInt(ClassificacaoInt(1)))
                        End If
                        NotasFinais = objHabilitacao.MediaCurso_DecLei139 & "( " & ClassificacaoExt & " ) valores"
                    End If
                    'Fim MediaCurso_DecLei139
                    If _MediaEmPontos AndAlso objHabilitacao.MediaAcessoES_DecLei139HasValue Then
                        NotasFinais &= " (" & objHabilitacao.MediaAcessoES_DecLei139 & " pontos)"
                    End If
                Else

                    'MediaCURSO
                    If objHabilitacao.MediaCursoHasValue Then

                        'Verifica Valor Extenso
                        Dim ClassificacaoInt As String() = Strings.Split(objHabilitacao.MediaCurso, ",")
                        ClassificacaoExt = ""

                        If CDbl(objHabilitacao.MediaCurso) > 0 Then
                            PerfAprov = False  'Nota (Em Números, Valor superior a 0)
                        End If

                        If ClassificacaoInt.Length() = 1 Then
                            ClassificacaoExt = ServicoUtil.PorExtenso2(CInt(ClassificacaoInt(0)))
                        ElseIf ClassificacaoInt.Length() = 2 Then
                            ClassificacaoExt = ServicoUtil.PorExtenso2(CInt(ClassificacaoInt(0))) + " vírgula " + ServicoUtil.PorExtenso2(CInt(ClassificacaoInt(1)))
                        End If
                        NotasFinais = objHabilitacao.MediaCurso & "( " & ClassificacaoExt & " ) valores"
                    End If
                    If _MediaEmPontos AndAlso objHabilitacao.MediaAcessoESHasValue Then
                        NotasFinais &= " (" & objHabilitacao.MediaAcessoES & " pontos)"
                    End If
                End If
                'Fim MediaCurso

            End If

            ' The grade-date filter and the final-grade fill apply only when _TipoMapa is 3. Other
            ' types print the table as returned.
            If _TipoMapa = 3 Then
                If _ImprimeNotasAnoLectivoActual = True Or _ImprimeEntreDatas = True Then
                    ' A date range chosen in the dialog takes priority over the current school
                    ' year, which runs from the start of the first period to the end of the third.
                    If _ImprimeEntreDatas = True Then
                        Dt_Return = _EntreDatasInicio
                        Dt2_Return = _EntreDatasFim
                    Else
                        Dt_Return = _AnoLectivoInicio1Periodo
                        Dt2_Return = _AnoLectivoFim3Periodo
                    End If

                    ' A temporary sequential ID gives each row a stable key. Rows are marked
                    ' during the loop and deleted afterwards, so the Rows collection is not
                    ' changed while it is being enumerated.
                    tabelamestra_IDENT.Columns.Add("ID", GetType(Integer))
                    tabelamestra_IDENT.AcceptChanges()
                    Dim j As Integer = 0
                    Dim VetorIDApagar As New List(Of Integer)
                    For Each row As DataRow In tabelamestra_IDENT.Rows
                        j = j + 1
                        row("ID") = j
                        ' Rows with a blank Data are always kept. Only dated rows outside the
                        ' inclusive range are removed.
                        If Trim(row("Data")) <> "" Then
                            If (CDate(row("Data")) < Dt_Return) Or (CDate(row("Data")) > Dt2_Return) Then
                                VetorIDApagar.Add(j)
                            End If
                        End If
                        row.AcceptChanges()
                    Next
                    For i = 0 To VetorIDApagar.Count - 1
                        For Each r In tabelamestra_IDENT.Select("ID = " & VetorIDApagar.Item(i) & " ")
                            ' Delete followed by AcceptChanges removes the row at once, so it no
                            ' longer appears in Rows or in the report.
                            r.Delete()
                            r.AcceptChanges()
                        Next
                    Next
                End If

                For Each row As DataRow In tabelamestra_IDENT.Rows
                    ' Each record row is matched to its discipline by comparing the Disciplina
                    ' text with NomeExtenso in the disciplines table.
                    Dim LinhasRow = dsDisciplinasHabilitacoes.Tables(0).Select("NomeExtenso = '" & CStr(row.Item("Disciplina")) & "'")
                    For Each LR In LinhasRow
                        ' The discipline with key 323 takes the FCT text built earlier instead of
                        ' its own grade. This happens only when the FCT final grade is non-zero.
                        If CInt(LR.Item("PK_Disciplina")) = 323 Then
                            If FCTAlunoClassificacaoFinal <> 0 Then
                                row("ClassificacaoFinal") = FCTAluno
                                row.AcceptChanges()
                            End If
                        Else
                            If CInt(LR.Item("ClassificacaoFinal")) <> 0 Then
                                ' A non-zero grade such as 12 becomes "12( " + PorExtenso2(12) + "
                                ' )". A zero grade leaves the cell as returned.
                                row("ClassificacaoFinal") = CStr(LR.Item("ClassificacaoFinal")) & "( " & ServicoUtil.PorExtenso2(CInt(LR.Item("ClassificacaoFinal"))) & " )"
                                row.AcceptChanges()
                            End If
                        End If
                    Next

                Next
            End If

            Dim rDocument As ReportDocument = Nothing

            ' Four report layouts cover the two dialog options: without the rubric column or with
            ' it, and with enrolment observations or without them.
            If _SemColunaRubrica Then
                If _OBSMatricula Then
                    rDocument = New P013a_Registo_Individual_OBS
                Else
                    rDocument = New P013a_Registo_Individual
                End If
            Else
                If _OBSMatricula Then
                    rDocument = New P013_Registo_Individual_OBS
                Else
                    rDocument = New P013_Registo_Individual
                End If
            End If

            ' This is reached only after the date filter removes every row. One placeholder row
            ' with the student's name and process number keeps the report printable with the
            ' identity section filled.
            If tabelamestra_IDENT.Rows.Count = 0 Then
                tabelamestra_IDENT.Rows.Add(obj_IdentAluno.Nome, obj_IdentAluno.NumeroProcesso, "", "", "", "", 0, "")
                tabelamestra_IDENT.AcceptChanges()
            End If

            Using rDocument

                ' The main table and both subreports' logo tables must be bound before export.
                ' Subreports 0 and 1 share the same logos table.
                rDocument.Database.Tables(0).SetDataSource(tabelamestra_IDENT)

                rDocument.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                rDocument.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                Dim Freguesia As String = ""
                Dim Concelho As String = ""

                If obj_IdentAluno.Id_NaturalidadeHasValue Then

                    Dim CodFreguesia As String = ServicoUtil.DaCodFreguesia(Utils.VerificaCampoNuloVemDaBaseDados(obj_IdentAluno.Id_Naturalidade, 0))
                    ' The council code is the first four characters of the parish code. Both names
                    ' stay empty when the student has no place of birth.
                    Dim CodConcelho As String = Mid(CodFreguesia, 1, 4)

                    Freguesia = New InovarDal.DALMISI.Freguesias_Misi(ServicoUtil.DaIDFreguesia(CodFreguesia)).Freguesia
                    Concelho = New InovarDal.DALMISI.Concelhos_Misi(ServicoUtil.DaIDConcelho(CodConcelho)).Concelho
                End If

                Dim IDTipoIdentificacao As String = ""
                Dim OutroDocIdent As String = ""

                If obj_IdentAluno.Id_TipoDocIdentHasValue Then
                    IDTipoIdentificacao = ServicoUtil.DaTipoIdentificacao(obj_IdentAluno.Id_TipoDocIdent, False)
                End If
                If obj_IdentAluno.OutroDocIdent IsNot DBNull.Value Then
                    OutroDocIdent = obj_IdentAluno.OutroDocIdent
                End If

                ' Text formula values are wrapped in single quotes so the report reads them as
                ' string literals.
                rDocument.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"

                rDocument.DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(_NomeCurso) & "'"

                rDocument.DataDefinition.FormulaFields("Nome").Text = "'" & UtilsProfissional.FazTexto(obj_IdentAluno.Nome) & "'"
                rDocument.DataDefinition.FormulaFields("DataNascimento").Text = "'" & obj_IdentAluno.Nascimento & "'"
                rDocument.DataDefinition.FormulaFields("TipoIdentificacao").Text = "'" & IDTipoIdentificacao & "'"
                rDocument.DataDefinition.FormulaFields("NumeroIdentificacao").Text = "'" & OutroDocIdent & "'"
                rDocument.DataDefinition.FormulaFields("NomePai").Text = "'" & UtilsProfissional.FazTexto(obj_IdentAluno.Pai) & "'"
                rDocument.DataDefinition.FormulaFields("NomeMae").Text = "'" & UtilsProfissional.FazTexto(obj_IdentAluno.Mae) & "'"
                rDocument.DataDefinition.FormulaFields("Freguesia").Text = "'" & UtilsProfissional.FazTexto(Freguesia) & "'"
                rDocument.DataDefinition.FormulaFields("Concelho").Text = "'" & UtilsProfissional.FazTexto(Concelho) & "'"

                rDocument.DataDefinition.FormulaFields("IdentifFCT").Text = "'" & UtilsProfissional.FazTexto(ServicoHabilitacoes.DaNomeEmpresaFCT(_IDTurma, _PKAluno)) & "'"
                rDocument.DataDefinition.FormulaFields("DataFCT").Text = "'" & FCTAlunoDataNotaFinal & "'"
                rDocument.DataDefinition.FormulaFields("ClassificacaoFinalFCT").Text = "'" & FCTAluno & "'"

                rDocument.DataDefinition.FormulaFields("IdentifPAT").Text = "'" & UtilsProfissional.FazTexto(ServicoHabilitacoes.DaNomeProjectoPAP(_IDTurma, _PKAluno)) & "'"
                rDocument.DataDefinition.FormulaFields("DataPAT").Text = "'" & PAPAlunoDataNotaFinal & "'"
                rDocument.DataDefinition.FormulaFields("ClassificaiFinalPAT").Text = "'" & PAPAluno & "'"

                rDocument.DataDefinition.FormulaFields("ClassificacaoFinalCurso").Text = "'" & NotasFinais & "'"

                rDocument.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & _EscolaNomeCargoOrgaoGestao & "'"
                ' When this option is off, the AssinaturaDisciplinas formula keeps the text
                ' defined in the report layout.
                If _AssinaturaDTDisciplinas Then
                    rDocument.DataDefinition.FormulaFields("AssinaturaDisciplinas").Text = "'O(a) Diretor(a) de Turma'"
                End If
                rDocument.DataDefinition.FormulaFields("CargoDireccaoFinal").Text = "'" & _EscolaNomeCargoOrgaoGestaoFinal & "'"

                ' These Boolean fields are assigned without quotes, so VB converts them to "True"
                ' or "False" and the formula reads them as Boolean literals.
                rDocument.DataDefinition.FormulaFields("MostraPaginacao").Text = _ImpPaginacao
                rDocument.DataDefinition.FormulaFields("LinhasCoresAlternadas").Text = _LinhaModulosCorAlternada
                rDocument.DataDefinition.FormulaFields("EscondeTextoFinal").Text = PerfAprov

                If _OBSMatricula Then
                    Dim ServiceMatType As New DAL.MatriculaServiceNew
                    ' ToCrystal is called with True here, while the other text fields are quoted
                    ' by hand.
                    Dim Observacoes As String = ServiceMatType.GetObservacoesMatriculas_ParaReports(_PKAluno, _IDTurma)
                    rDocument.DataDefinition.FormulaFields("ObservacoesMatricula").Text = UiExtensions.ToCrystal(Observacoes, True)
                End If

                If _ImprimeEntreDatas = True Then
                    ' The chosen range is printed only when the dialog asked for a date range. The
                    ' dates use the short date format of the current culture.
                    rDocument.DataDefinition.FormulaFields("DataDeXaY").Text = "' (de " & _EntreDatasInicio.ToShortDateString & " a " & _EntreDatasFim.ToShortDateString & ")'"
                End If

                rDocument.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P013'"
                rDocument.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                rDocument.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                rDocument.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios

                ' The export happens inside Using, so the report document is disposed once its PDF
                ' stream exists. The stream itself is kept in _ListaPDF.
                mstream = rDocument.ExportToStream(ExportFormatType.PortableDocFormat)
            End Using

            If (mstream IsNot Nothing) Then _ListaPDF.Add(mstream)

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString

        Finally
            ' In batch mode the Finally block leaves the task running, so AbreProgressTodos can
            ' continue with the next student.
            If CBool(SoUmAluno) Then SetAsyncTaskAsFinished()

        End Try
    End Sub

    Private Sub MostraResultado()
        ' An error takes priority. Even when some PDFs were produced before a failure, only the
        ' error is shown.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)

        ElseIf _ListaPDF.Count = 0 Then
            MyMsg.W("Não existem dados para Imprimir.", "Impressões")

        Else
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

            ' All collected streams are merged into one PDF in list order. _TodosAlunos is passed
            ' to the merge so it knows whether this is a whole-class run.
            _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, _TodosAlunos)
            ' With _send the PDF is downloaded as Registo_Individual.pdf. Otherwise an
            ' ImprimeRelatorio message carrying the bytes is published for this session.
            If _send Then SendFile(_pdf, "Registo_Individual.pdf", InovarMais.Core.Shared.DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Registo_Individual", ".pdf", InovarMais.Core.Shared.DownloadContentType.Pdf))

            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
        End If
        _send = True
    End Sub

    Private Sub SaveRGPD(ByVal LFKAlunos As List(Of Integer))
        Dim selectedFields As New List(Of String)
        ' These labels match the personal fields the report fills: birth date, identification
        ' number, parents' names and the birthplace parish and council.
        selectedFields.AddRange(New String() {
                                "Data Nascimento",
                                "Número Identificação",
                                "Nome Pai",
                                "Nome Mãe",
                                "Freguesia Naturalidade",
                                "Concelho Naturalidade"
                                })

        Dim LEntidade = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim _logs As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)
        Dim NomeLog As String = Me.NomeReduzidoRelatorio & "-" & Me.NomeExtensoRelatorio

        ' One log entry covers every student in the list. It records the caller IP, the report's
        ' short and long names, the fields accessed and the current user.
        _logs.Add(RGPD_Helper.BuildLog(_IP, NomeLog, LEntidade, selectedFields, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))
        If _logs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(_logs)
    End Sub
End Class
