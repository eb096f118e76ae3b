' Prints the individual record report ("Registo Individual (Termos)") for the selected student and
' writes a data-protection (RGPD) access log. Print() requires a class and a student in the
' session. It captures the user entity, caller IP and view name, then opens the PrePrint dialog
' with options that depend on how many enrolments are in the session. The callback Print(data)
' walks every enrolment and calls GenerateReport for each, adding one page each time. It then
' publishes all pages into PDF and logs the students whose data were shown. GenerateReport gathers
' identity, birthplace, course, transition status and the subjects/modules table into the Crystal
' report.
Imports CrystalDecisions.CrystalReports.Engine
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao

Public Class EB159
    Inherits ButtonReport
    Implements IAmReportButton, IHaveDadosSensiveis

#Region "Propriedades"

    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

    ''' <summary>
    ''' These three values are captured in Print() at click time so that SaveRGPDLog, which runs
    ''' later from the dialog callback, logs the user, IP and view of that click.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

#End Region 'Propriedades

#Region "Construtores"

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB159")
        ButtonToolTip = "Registo Individual (Termos)"

        ' A button click always prints with send set to True.
        Me.SetActionToPrintClick(Sub() Print(True))
    End Sub

#End Region 'Construtores

#Region "IAmReportButton"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Secundario_E_Prof_Tecnologico_Regime_Articulado_B}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each p As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(p) = False
            Next

            ' Every other ReportDataNeeded key stays False.
            ret(ReportDataNeeded.Aluno) = True
            ret(ReportDataNeeded.Turma) = True

            Return ret
        End Get
    End Property

#End Region 'IAmReportButton

#Region "Private Methods"

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim ses As SessionHelper = SessionHelper.GetFromSession
        ' The class is checked before the student, so when both are missing only the class warning
        ' appears. PDF is cleared in both cases.
        If (ses.Report.FK_Turma = 0) Then
            _PDF = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        ElseIf (ses.Report.FK_Aluno = 0) Then
            _PDF = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador
        _ip = General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"

        If (ses.Report.Matriculas.Count > 1) Then
            'Caso o aluno tenha mais do que uma matricula
            PrePrint.Open(AddressOf Print,
                          PrePrint.Opcao.PDF_DOC,
                          PrePrint.Opcao.TodasDisciplinasModulos,
                          PrePrint.Opcao.DataInicio_DataTermo,
                          PrePrint.Opcao.ComRubrica,
                          PrePrint.Opcao.ComAssinaturaDirectorCurso)
        Else
            'Caso seja apenas uma matricula, ja tem os valores pre carregados da matricula para assumir
            PrePrint.Open(AddressOf Print,
                          Tuple.Create(PrePrint.Opcao.DataInicio_DataTermo, CType(Nothing, Object())),
                          Tuple.Create(PrePrint.Opcao.PDF_DOC, CType(Nothing, Object())),
                          Tuple.Create(PrePrint.Opcao.ComRubrica, CType(Nothing, Object())),
                          Tuple.Create(PrePrint.Opcao.ComAssinaturaDirectorCurso, CType(Nothing, Object())),
                          Tuple.Create(PrePrint.Opcao.TodasDisciplinasModulos, CType(Nothing, Object())),
                          Tuple.Create(PrePrint.Opcao.CursosAluno, New Object() {NivelEnsino.Secundario_E_Prof_Tecnologico_Regime_Articulado_B}))
        End If
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        ' The same MyData is reused: each pass overwrites FK_Matricula (the key) and FK_Aluno (the
        ' value) before GenerateReport, so each page reads the current enrolment and student.
        Dim myDat As New MyData With {.PrePrintConfis = data}
        Dim matriculasAlunos = SessionHelper.GetFromSession.Report.Matriculas
        For Each item In matriculasAlunos
            myDat.MySession.Report.FK_Matricula = item.Key
            myDat.MySession.Report.FK_Aluno = item.Value
            GenerateReport(myDat)
        Next

        ' Publish runs once, after every enrolment has added its page with AddPage.
        _PDF = Publish(_send, data, False)

        ' Receives one student id per enrolment; SaveRGPDLog removes repeats, so two enrolments of
        ' the same student log one entity.
        SaveRGPDLog(matriculasAlunos.Values)
    End Sub

    Private Sub GenerateReport(data As MyData)
        Dim ser As New InovarServices.EnsinoBasico.TurmaService
        Dim serMatricula As New InovarServices.EnsinoBasico.MatriculaService
        Dim ses = data.MySession
        Dim app = data.MyApp

        Dim ident As New IdentAluno(ses.Report.FK_Aluno)
        Dim morada As DTOMoradaNaturalidadeAluno = (New InovarServices.EnsinoBasico.AlunoService).Get_DadosMoradaNaturalidade(ses.Report.FK_Aluno)

        'Obtem a turma transitada
        Dim transitou As Boolean
        Dim matID As Integer
        Dim pkTurma As Integer
        ' With a course chosen in the dialog, the student's most recent enrolment in that course
        ' (by UltimaDataMatricula) supplies the enrolment and class. DefaultIfEmpty makes
        ' FirstOrDefault return an empty MatriculaAluno instead of Nothing when the student has
        ' none.
        If (data.PrePrintConfis.PK_Curso <> 0) Then
            Dim serMatriculas As New InovarServices.EnsinoBasico.Vocacional.MatriculaService
            Dim matuc = (From x In serMatriculas.ListarMatriculasDoAluno(ses.Report.FK_Aluno, data.PrePrintConfis.PK_Curso).DefaultIfEmpty(New InovarServices.EnsinoBasico.Vocacional.MatriculaService.MatriculaAluno) Order By x.UltimaDataMatricula Descending).FirstOrDefault

            matID = matuc.fkMatricula
            pkTurma = serMatricula.Get_PKTurma(matID)

            ' The transition check runs only for fkSituacao 1 or 6; any other situation gives
            ' False without calling the service.
            transitou = If({1, 6}.Contains(matuc.fkSituacao),
                           serMatricula.VerificaAlunoTransitouPelaMatricula(matID),
                           False)
        Else
            ' Without a course, the enrolment and class come from the session values set by the
            ' loop in Print(data).
            matID = ses.Report.FK_Matricula
            pkTurma = ses.Report.FK_Turma

            transitou = serMatricula.VerificaAlunoTransitouPelaMatricula(matID)
        End If

        Dim serCurso As New InovarServices.EnsinoBasico.CurriculosService
        ' The course of the chosen class supplies the name printed and the PK_Curso used to filter
        ' the listings below.
        Dim curso As DTOCursoTurma = serCurso.DaCursoDaTurma(pkTurma)

        Using rpt As New EB159_Registo_Individual
            ' Subreport 0 takes the header and subreport 1 the footer.
            data.FillHeader(rpt.Subreports(0))

            'PARTICIPANTE
            rpt.SetFormula("Nome", ident.Nome)
            rpt.SetFormula("DataNascimento", ident.Nascimento.ToShortDateString)
            rpt.SetFormula("NomePai", ident.Pai)
            rpt.SetFormula("NomeMae", ident.Mae)
            rpt.SetFormula("TipoIdentificacao", (New GLOBAL_.UtilService).DaTipoIdentificacao(ident.Id_TipoDocIdent, True))
            rpt.SetFormula("NumeroIdentificacao", ident.OutroDocIdent)
            rpt.SetFormula("Freguesia", morada.Naturalidade.Freguesia)
            rpt.SetFormula("Concelho", morada.Naturalidade.Concelho)

            'CURSO
            rpt.SetFormula("NomeCurso", curso.Nome)

            'DESPACHO
            rpt.SetFormula("CargoDireccao", If(data.PrePrintConfis.ComAssinaturaDirectorDeCurso, "O(a) Diretor(a) de Curso", app.Escola.TipoOrgaoGestao))
            rpt.SetFormula("CargoDireccaoFinal", app.Escola.TipoOrgaoGestao)
            rpt.SetFormula("MostraRubrica", data.PrePrintConfis.ComRubrica)

            rpt.SetFormula("Transita", transitou)

            'Disciplinas/modulos
            Dim rep As New InovarServices.EnsinoBasico.Impressao.EB159
            ' Handed to whichever listing runs and read after it into the Legenda formula.
            Dim legenda As String = ""

            ' There are three sources: all of a chosen course, all the student's enrolments, or
            ' only the dialog's date range.
            If (data.PrePrintConfis.TodasDisciplinasEModulos) Then
                If (data.PrePrintConfis.PK_Curso <> 0) Then
                    Using tb = rep.Listar_TodasDoCurso(ses.Report.FK_Aluno, ses.AnoLectivo.Inteiro, curso.PK_Curso, legenda)
                        ' The Using block disposes the table once it has been bound to the report.
                        rpt.Database.Tables(0).SetDataSource(tb)
                    End Using
                Else
                    Using tb = rep.Listar_TodasMatriculas(ses.Report.FK_Aluno, ses.AnoLectivo.Inteiro, curso.PK_Curso, legenda)
                        rpt.Database.Tables(0).SetDataSource(tb)
                    End Using
                End If
            Else
                Using tb = rep.Listar_EntreDatas(ses.Report.FK_Aluno, ses.AnoLectivo.Inteiro, data.PrePrintConfis.DataInicio, data.PrePrintConfis.DataTermo, curso.PK_Curso, legenda)
                    rpt.Database.Tables(0).SetDataSource(tb)
                End Using
            End If

            rpt.SetFormula("Legenda", legenda)

            data.FillFooter(rpt.Subreports(1), ButtonText)

            ' The page is added while rpt is still inside its Using block, before it is disposed.
            AddPage(rpt, data.PrePrintConfis.Formato)
        End Using
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' With no students, no log is built or saved.
        If (idsAlunos.HasItems) Then
            ' Labels of the sensitive fields shown in the report, recorded in the log as
            ' encrypted.
            Dim camposEncriptados As List(Of String) = {
                "Data de nascimento",
                "Doc. Ident"
            }.ToList
            Dim logs As MembershipRolesProfiles.RGPD.RGPD_Log = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), camposEncriptados, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(logs)
        End If
    End Sub

#End Region 'Private Methods

    ''' <summary>
    ''' Adds no members; PrePrintConfis, MySession, MyApp, FillHeader and FillFooter are all used
    ''' through DTOReport.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

    End Class

End Class
