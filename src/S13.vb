' Builds the S13 habilitations sheet as one Telerik report page per student, either for the
' selected student or for each enrolment returned for the session's class. A button click calls
' Print(True). Print checks that a student is selected and opens PrePrint with the all-students
' option; PrePrint's callback is Imprime. Imprime chooses the student and enrolment ids and calls
' ImprimeMapa013 for each one. ImprimeMapa013 loads the student, enrolment, class and active
' secondary habilitation record, fills a Construtor and adds a page. Imprime then publishes all
' pages into _pdf, and the flag stored by Print(send) decides whether the file is sent.
#Region " Imports "

Imports EnsinoBasico.ServicesUtils
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos.Eb
Imports Relatorios.Alunos.SEC013
Imports System.Drawing.Printing
Imports InovarMais.Core.Extensions
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
#End Region

Public Class S13 : Inherits ButtonTelerik : Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Array de bytes com o conteúdo do relatório impresso
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "S13")
        ButtonToolTip = "Ficha informativa de habilitações"

        ' Clicks always print with send set to True.
        SetActionToPrintClick(Sub() Print(True))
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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so no teaching level is listed for this button.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value gets a key set to False; only Turma and Aluno are then marked as
            ' needed.
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each dataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(DirectCast(dataNeeded, ReportDataNeeded)) = False
            Next
            needed(ReportDataNeeded.Turma) = True
            needed(ReportDataNeeded.Aluno) = True
            Return needed
        End Get
    End Property

    ''' <summary>
    ''' BadDataOn receives a map from warning text to a failing condition. The only condition here
    ''' is FK_Aluno being 0, and PrePrint opens only when that check does not fail. A selected
    ''' student is therefore required even before the all-students choice is made.
    ''' </summary>
    Private Sub Print()
        Dim bd As New Dictionary(Of String, Boolean)
        Dim session = SessionHelper.GetFromSession()

        bd(MyMsg.MyWarnings.NaoSelecionouOAluno.GetDescription()) = session.Report.FK_Aluno = 0

        If Not Utils.BadDataOn(bd) Then
            PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.TodosAlunos)
        End If
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim session = SessionHelper.GetFromSession()

        ' In all-students mode the class must be set. Each returned pair passes its value as the
        ' student id and its key as the enrolment id.
        If data.TodosAlunos Then
            If session.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)

                Exit Sub
            End If

            Dim matriculas = New MatriculasNovoLayoutService().Get_PKsMatriculaEAlunoDaTurma(session.Report.FK_Turma)

            For Each Item In matriculas
                ImprimeMapa013(Item.Value, Item.Key)
            Next
        Else
            ' IsIn(0, ...) is true when either the student or the class is 0, so single-student
            ' printing needs both to be selected.
            If Not UiExtensions.IsIn(0, {session.Report.FK_Aluno, session.Report.FK_Turma}) Then
                ImprimeMapa013(session.Report.FK_Aluno, session.Report.FK_Matricula)
            Else
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)

                Exit Sub
            End If
        End If

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' Publishing runs even when ImprimeMapa013 skipped some students with a warning. Only the
        ' pages that were added are published.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
    End Sub

    Private Sub ImprimeMapa013(idAluno As Integer, idMatricula As Integer)
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        Dim um As New InovarServices.GLOBAL_.UtilService
        Dim cs As New InovarServices.EnsinoSecundario.CurriculosService
        Dim alu As New InovarServices.GLOBAL_.AlunoService
        Dim ss As New InovarServices.EnsinoSecundario.SecundarioService
        Dim ia As New InovarDal.DALIDENT.IdentAluno(idAluno)
        Dim m As New InovarDal.DALENSINOBASICO.Matricula(idMatricula)
        Dim t As New InovarDal.DALENSINOBASICO.Turma(m.Fk_Turma)
        ' The birthplace id falls back to 0 when it cannot be read. The parish code returned by
        ' DaCodFreguesia is converted to a number for the parish lookup, and its first four
        ' characters give the municipality key.
        Dim sNaturalidade = um.DaCodFreguesia(um.TryGetValue(Of Integer)(ia.Id_Naturalidade, 0))
        Dim mpCodFreguesia = Mid(sNaturalidade, 1, 4)
        Dim Freguesia As New InovarDal.DALMISI.Freguesias_Misi(
            InovarDal.DALMISI.Freguesias_Misi.Columns.Pk_FreguesiasMISI, um.CDouble(sNaturalidade))
        Dim Concelho As New InovarDal.DALMISI.Concelhos_Misi(
            InovarDal.DALMISI.Concelhos_Misi.Columns.Pk_ConcelhosMISI, um.CDouble(mpCodFreguesia))
        ' Takes the single habilitation row for this student whose Activo is not 0. Without such a
        ' row the student is skipped with a warning and no page is added.
        Dim h As InovarDal.DALIDENT.HabilitacoesSecundario =
            InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.HabilitacoesSecundario.Schema) _
                .Where(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno) _
                .IsEqualTo(idAluno).And(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                .ExecuteSingle(Of InovarDal.DALIDENT.HabilitacoesSecundario)()

        If h Is Nothing Then
            MyMsg.W("Não existem dados para imprimir.")

            Exit Sub
        End If
        ' The detailed habilitations are fetched using the curriculum of that active row. A
        ' Nothing result skips the student in the same way.
        Dim dtoHabilitacoes As InovarServices.DALDTOs.DTOHabilitacoesSecundario =
            alu.DaHabilitacoesSecundario(ia.Pk_IdentAluno, h.Fk_Curriculo)

        If dtoHabilitacoes Is Nothing Then
            MyMsg.W("O(a) aluno(a) selecionado(a) não tem habilitações.")

            Exit Sub
        End If

        ' The formula table from ImprimirMapa001 becomes the report lines through ToTypedList
        ' further down.
        Dim dtFormulas As DataTable = New InovarServices.EnsinoSecundario.ImpressoesService() _
            .ImprimirMapa001(dtoHabilitacoes)
        ' Each average is shown as the number followed by its words in parentheses. A value of
        ' exactly 0.0 is replaced by --.
        Dim Media As String = String.Concat(CStr(dtoHabilitacoes.Nota_MediaComEF), "(", um.DaNotaPorExtenso(dtoHabilitacoes.Nota_MediaComEF), ")")

        If dtoHabilitacoes.Nota_MediaComEF = 0.0 Then
            Media = "--"
        End If
        Dim strMediaPorExtenso = String.Concat(CStr(dtoHabilitacoes.NotaMediaAcessoComEF), "(", um.DaNotaPorExtenso(dtoHabilitacoes.NotaMediaAcessoComEF), ")")

        If dtoHabilitacoes.NotaMediaAcessoComEF = 0.0 Then
            strMediaPorExtenso = "--"
        End If
        Dim Nivel = ""

        ' Class year ids 14, 15 and 16 become 10º, 11º and 12º in front of the class designation;
        ' any other id leaves the level text empty.
        Select Case t.Fk_Ano
            Case 14
                Nivel = String.Concat("10º ", t.Designacao)
            Case 15
                Nivel = String.Concat("11º ", t.Designacao)
            Case 16
                Nivel = String.Concat("12º ", t.Designacao)
        End Select
        ' A diploma date equal to 1 January 1900 is printed as empty text; any other date is
        ' passed on as it is.
        Dim constructor As New Construtor With {.AnoConclusao = dtoHabilitacoes.AnoLectivo12Ano_Texto,
                                                .DataDiploma = If(dtoHabilitacoes.Data_Diploma = New Date(1900, 1, 1), "", dtoHabilitacoes.Data_Diploma),
                                                .MediaFinalCurso = Media,
                                                .MediaAcessoEnsinoSuperior = strMediaPorExtenso,
                                                .NomeCurso = dtoHabilitacoes.Nome_Curriculo,
                                                .AnoLetivo = SessionHelper.GetFromSession().AnoLectivo.Texto,
                                                .Turma = Nivel,
                                                .NomeAluno = ia.Nome,
                                                .NProcesso = CStr(ia.NumeroProcesso),
                                                .ConcelhoEscola = UtilsNewLayout.GetLocalidadeEscola(),
                                                .IDRelatorio = "S13"}
        Dim retorno As List(Of Formula) = New List(Of Formula)
        retorno = InovarMais.Core.Extensions.Data.DataTables.ToTypedList(Of Formula)(dtFormulas)
        Dim service As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        ' The financing check uses the session's class rather than the enrolment's class t. In
        ' all-students mode the enrolments come from that same class.
        Dim isTurmaPOPH As Boolean = service.CheckTurmaFinanciadaPOPH(SessionHelper.GetFromSession().Report.FK_Turma)

        ' Using disposes the report once its page has been added as PDF.
        Using r = New Relatorios.Alunos.SEC013.Relatorio(isTurmaPOPH, constructor)
            r.SetToReport(retorno)
            AddPage(r, InovarMais.Core.Shared.DownloadContentType.PDF, False)
        End Using

        ' Reached only when a page was added; the early exits above return without resetting the
        ' cursor.
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub
End Class
