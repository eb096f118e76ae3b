' Builds the "Termo" report for the CEF matriculas of one student or of every student in a class,
' then records which students' personal data was printed. Print() captures the RGPD context, which
' is the user entity, caller IP and view name. It then goes either straight to PrintOne or through
' the PrePrint dialog, whose callback is Print(PrePrintDTO). PreparaMapa calls GeraFicheiro for
' each student, which calls Imprime once per matricula, and then publishes the result once. The
' students collected in _idsAlunos along the way feed a single RGPD log entry.
Imports Gizmox.WebGUI.Forms
Imports InovarAlunos.EmbeddedResources.Resources
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core.Web.Extensions
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.DALDTOs
Imports MembershipRolesProfiles
Imports InovarServices.RGPD_Helper
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web.Extensions.UI

Partial Public Class CEF001
    Inherits ButtonReport
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' fromMatriculas decides whether Print() opens the pre-print dialog, which offers the
    ''' whole-class option, or prints the single student in the session straight away.
    ''' </summary>
    Public Sub New(fromMatriculas As Boolean)
        _fromMatriculas = fromMatriculas
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF001")
        ButtonToolTip = "Termo"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Starts as True, so a print begun by the button click publishes with sending enabled unless
    ''' Print(send) set it first.
    ''' </summary>
    Dim _send As Boolean = True
    Dim _pdf As Byte()
    Dim _fromMatriculas As Boolean
    Dim _entUtilizador As RGPD.RGPD_LOG_Entidade
    Dim _ip, _vista As String
    Private _idsAlunos As List(Of Integer)
    Dim _orgaoGestao As String

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag used later by Publish, then runs the same flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Only student data is requested, but every ReportDataNeeded value still gets a key, set to
    ''' False by default.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(val) = False
            Next
            res(ReportDataNeeded.Aluno) = True
            Return res
        End Get
    End Property

    Private Sub Print()
        Dim sess = SessionHelper.GetFromSession()
        _orgaoGestao = ApplicationHelper.GetFromApplication().Escola.TipoOrgaoGestao

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        ' Cleared on each run so the RGPD log lists only the students printed this time.
        _idsAlunos = New List(Of Integer)

        If (_fromMatriculas) Then
            ' Comparing an Integer with Nothing compares it with 0, so an unset class key stops
            ' here.
            If (sess.Report.FK_Turma = Nothing) Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Return
            End If
            PrePrint.Open(AddressOf Print, New PrePrint.Opcao() _
                                {
                                    PrePrint.Opcao.TodosAlunos,
                                    PrePrint.Opcao.PDF_DOC
                                })
        Else
            PrintOne()
        End If
    End Sub
    ''' <summary>
    ''' Starts as an empty DTO so the direct PrintOne path still has something to pass to Publish;
    ''' the dialog callback replaces it.
    ''' </summary>
    Dim pData As PrePrintDTO = New PrePrintDTO()
    Private Sub Print(data As PrePrintDTO)
        pData = data
        If (data.TodosAlunos) Then
            PrintAll()
        Else
            PrintOne()
        End If
    End Sub
    Private Sub PrintAll()
        Dim sess = SessionHelper.GetFromSession()
        PreparaMapa(sess.Report.FK_Turma, Nothing, Nothing)
    End Sub
    Private Sub PrintOne()
        Dim sess = SessionHelper.GetFromSession()
        ' Stops when either the student key or the matricula key is 0. For example, FK_Aluno 15
        ' with FK_Matricula 0 shows the warning.
        If ((0).IsIn(sess.Report.FK_Aluno, sess.Report.FK_Matricula)) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        Else
            PreparaMapa(Nothing, sess.Report.FK_Aluno, sess.Report.FK_Matricula)
        End If
    End Sub

    Private Sub PreparaMapa(pkTurma As Integer, pkAluno As Integer, pkMatricula As Integer)
        Dim ms As New MatriculaService

        ' Nothing converts to 0 here, so the class branch runs only for a positive pkTurma, and
        ' the single-student path, which passes 0, uses pkAluno instead.
        If (pkTurma > Nothing) Then
            Dim turmas = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, pkTurma).Load()
            ' One call per matricula row, so a student with several rows in the class is processed
            ' more than once; the Distinct in SaveRGPDLog keeps one log entry per student.
            For Each mat In turmas
                GeraFicheiro(mat.Fk_Aluno)
            Next
        Else
            GeraFicheiro(pkAluno)
        End If

        ' Publish runs once, after all Imprime calls, and its result is what the PDF property
        ' returns.
        _pdf = Publish(_send, pData, False)

        SaveRGPDLog(_idsAlunos)
    End Sub

    Private Sub GeraFicheiro(pkAluno As Integer)
        Dim listaMatriculas = New MatriculasNovoLayoutService().DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno)

        ' A student with no listed matricula prints nothing and is never added to _idsAlunos, so
        ' they are absent from the log.
        If Not listaMatriculas.Count = Nothing Then

            Dim util = New InovarServices.GLOBAL_.UtilService
            Dim aluno = New DALIDENT.IdentAluno(pkAluno)

            Dim codFreguesia = util.DaCodFreguesia(util.TryGetValue(aluno.Id_Naturalidade, 0))
            ' The concelho and provincia codes are prefixes of the freguesia code. A code of
            ' "110601" gives "1106" and "11", and Mid returns the whole string when it is shorter.
            Dim codConcelho As String = Mid(codFreguesia, 1, 4)   ' de natural
            Dim codProvincia As String = Mid(codFreguesia, 1, 2)

            Dim conNat = New DALMISI.Concelhos_Misi(util.DaIDConcelho(codConcelho))
            Dim freNat = New DALMISI.Freguesias_Misi(util.DaIDFreguesia(codFreguesia))

            For Each avaliacao In listaMatriculas
                Imprime(avaliacao.PK_Matricula, aluno.Nome, freNat.Freguesia, conNat.Concelho, aluno.Nascimento, aluno.Pai,
                        aluno.Mae, aluno.NumeroProcesso)
            Next
            ' Added once per student, after all of that student's matriculas have been printed.
            _idsAlunos.Add(pkAluno)

        End If

    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If (idsAlunos.HasItems()) Then
            ' Birth date is the field logged as accessed, matching aluno.Nascimento passed to
            ' Imprime.
            Dim campos As List(Of String) = {"Data de nascimento"}.ToList
            Dim log = RGPD_Helper.BuildLog(_ip, _vista, GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), campos, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(log)
        End If
    End Sub

End Class
