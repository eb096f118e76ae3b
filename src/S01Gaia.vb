' Prints a secondary-school certificate (report code S01A) for the student selected in the
' session. A click first asks whether to include a component column, which sets comComponente.
' OnPrint then checks that a student is selected, captures the user, caller IP and view name for
' the RGPD log, and opens a pre-print dialog. The dialog calls Imprime, which loads the student's
' active secondary qualification and builds a Formula with averages, identity data and one grade
' row per subject. It fills the Telerik report, stores the published bytes in _pdf and logs the
' sensitive fields that were shown.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Common
Imports InovarDal
Imports InovarDal.DalHelpers
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Dates
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoSecundario
Imports InovarServices.GLOBAL_
Imports i9.Services.Reports
Imports Relatorios.Alunos.S01a
Imports Telerik.Reporting

Public Class S01Gaia : Inherits ButtonTelerik : Implements IAmReportButton, IHaveDadosSensiveis
    ''' <summary>
    ''' Whether PublishWithFileName sends the output; it defaults to True and is overwritten by
    ''' Print(send) before that path's prompt appears.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes returned by the last PublishWithFileName call, exposed through PDF; Nothing until a
    ''' print completes.
    ''' </summary>
    Private _pdf() As Byte

    ''' <summary>
    ''' Set in OnPrint before the dialog opens and read later by SaveRGPDLog, after the dialog's
    ''' callback has run.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    Public Sub New()
        ' The label comes from PrintHelper using the class name and the code "S01A";
        ' NomeReduzidoRelatorio passes this ButtonText through the same helper again.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S01A")
        ButtonToolTip = "Certidão (cursos científico-tecnológicos)"
        SetActionToPrintClick(AddressOf Print)
    End Sub


    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag and then goes through the same Yes/No prompt, so nothing prints until
    ''' the user answers it.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value is added as False first so that each key exists; only Turma and
            ' Aluno are then marked as needed.
            Dim d = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each n As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(n) = False
            Next
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Aluno) = True
            Return d
        End Get
    End Property

    ''' <summary>
    ''' Chosen by the prompt through Comp or SemComp; ImprimeMapaS01Telerik reads it to pick the
    ''' data query and to set ComColunaComponente.
    ''' </summary>
    Private comComponente As Boolean

    Private Sub Comp()
        comComponente = True
        OnPrint()
    End Sub

    Private Sub SemComp()
        comComponente = False
        OnPrint()
    End Sub

    Private Sub Print()
        ' Yes goes to Comp and No goes to SemComp; both set the flag and then continue into
        ' OnPrint.
        MyMsg.YN("Imprimir com coluna para componente?", AddressOf Comp, AddressOf SemComp)
    End Sub


    Private Sub OnPrint()
        ' BadDataOn receives a warning mapped to its condition; the method returns early when no
        ' student is selected (FK_Aluno is 0).
        If Utils.BadDataOn(New Dictionary(Of String, Boolean) From {
                               {InovarMais.Core.Extensions.Enums.GetDescription(MyMsg.MyWarnings.NaoSelecionouOAluno), SessionHelper.GetFromSession().Report.FK_Aluno = 0}
                           }) Then Return
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        ' Offers a PDF/DOC format choice and a Yes/No option whose setter writes
        ' AssinaturaPeloOrgaoGestao on the PrePrintDTO that Imprime later receives.
        PrePrint.Open(AddressOf Imprime,
                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, New Object() {}),
                      Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, New Object() {"Assinatura pelo orgão de gestão",
                       CType(Sub(x, opcoes) opcoes.AssinaturaPeloOrgaoGestao = x, Action(Of Boolean, PrePrintDTO))}))
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        ImprimeMapaS01Telerik(data)
    End Sub

    Private Sub ImprimeMapaS01Telerik(data As PrePrintDTO)
        Dim u As New InovarServices.EnsinoBasico.UtilService()
        Dim cS As New EnsinoSecundario.CurriculosService()
        Dim alS As New InovarServices.GLOBAL_.AlunoService()
        Dim eS As New SecundarioService()

        Dim sess = SessionHelper.GetFromSession()
        Dim appHelper = ApplicationHelper.GetFromApplication()

        Dim aluno As New IdentAluno(sess.Report.FK_Aluno)

        ' Reads the student's qualification row where Activo is not 0; without one, the method
        ' warns that there is nothing to print and stops.
        Dim habSec = InovarDal.DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema). _
                    Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno). _
                    And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of HabilitacoesSecundario)()

        If habSec Is Nothing Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Return
        End If

        ' The qualification record is loaded for the student and for the curriculum taken from
        ' habSec.
        Dim habilitacoes = alS.DaHabilitacoesSecundario(aluno.Pk_IdentAluno, habSec.Fk_Curriculo)
        If habilitacoes Is Nothing Then
            MyMsg.W("O(a) aluno(a) selecionado(a) não tem habilitações.")
            Return
        End If

        Dim dtDadosTurma As DataTable
        ' The Complemento query backs the component column; the row loop below checks for a
        ' "Componente" column, so either table shape works.
        If (comComponente) Then
            dtDadosTurma = New EnsinoSecundario.ImpressoesService().ImprimirMapa001Complemento(habilitacoes)
        Else
            dtDadosTurma = New EnsinoSecundario.ImpressoesService().ImprimirMapa001(habilitacoes)
        End If

        ' Each average prints as the number followed by its words in parentheses; 0 means no value
        ' and becomes "--", so the suffix added later gives "-- valores".
        Dim MediaFinalCurso = habilitacoes.Nota_MediaComEF & "(" & u.DaNotaPorExtenso(habilitacoes.Nota_MediaComEF) & ")"
        If habilitacoes.Nota_MediaComEF = 0 Then
            MediaFinalCurso = "--"
        End If

        Dim MediaFinalAcessoSuperior = habilitacoes.NotaMediaAcessoComEF & "(" & u.DaNotaPorExtenso(habilitacoes.NotaMediaAcessoComEF) & ")"
        If habilitacoes.NotaMediaAcessoComEF = 0 Then
            MediaFinalAcessoSuperior = "--"
        End If

        Dim MediaFinalCursoSEf = habilitacoes.NotaMediaSemEF & "(" & u.DaNotaPorExtenso(habilitacoes.NotaMediaSemEF) & ")"
        If habilitacoes.NotaMediaSemEF = 0 Then
            MediaFinalCursoSEf = "--"
        End If

        Dim MediaFinalAcessoSuperiorCursoSEf = habilitacoes.NotaMediaAcessoSemEF & "(" & u.DaNotaPorExtenso(habilitacoes.NotaMediaAcessoSemEF) & ")"
        If habilitacoes.NotaMediaAcessoSemEF = 0 Then
            MediaFinalAcessoSuperiorCursoSEf = "--"
        End If

        ' The default is "Frequentou". With a session enrolment it becomes "Frequenta", unless the
        ' enrolment situation is 2, 3 or 4. A non-zero final average always wins with "Concluiu",
        ' e.g. situation 1 with average 0 gives "Frequenta".
        Dim ConcluiuFrequenta As String = "Frequentou"
        If sess.Report.FK_Matricula <> 0 Then
            Dim matricula As New Matricula(sess.Report.FK_Matricula)
            ConcluiuFrequenta = "Frequenta"
            If {2, 3, 4}.Contains(matricula.Fk_SituacaoDaMatricula) Then ConcluiuFrequenta = "Frequentou"
        End If
        If habilitacoes.Nota_MediaComEF <> 0 Then ConcluiuFrequenta = "Concluiu"

        ' Turned into "" so that the Length check used for AnoConclusao cannot fail on Nothing.
        If habilitacoes.AnoLectivo12Ano_Texto Is Nothing Then
            habilitacoes.AnoLectivo12Ano_Texto = ""
        End If

        Dim dados As DTOMoradaNaturalidadeAluno = New InovarServices.EnsinoBasico.AlunoService().Get_DadosMoradaNaturalidade(aluno.Pk_IdentAluno)

        ' A fixed list of internal course codes marks scientific courses; this drives Tecnologico
        ' and the "PAT"/"PAA" label.
        Dim eCientifico As Boolean = UiExtensions.IsIn(CInt(habSec.CodigoInternoCurso), {204, 205, 206, 207, 208, 209, 210, 211, 212, 213,
                                      479, 488, 489, 490, 491, 492, 493, 494, 495, 496,
                                      497, 498, 499, 500, 623, 624, 629, 659})

        Dim eArtistico As Boolean = CodigosCursoSecundario.IsArtistico(habSec.CodigoInternoCurso)

        ' Lists the student's enrolments joined to their classes, newest school year first, so row
        ' 0 is the latest class.
        Dim dtTurma As DataTable = InovarDal.DALENSINOBASICO.DB.Select(New String() {Turma.Columns.Pk_Turma}).From(Matricula.Schema). _
                    InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn). _
                    Where(Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet().Tables(0)

        Dim eFinanciada = False
        ' Only the latest class is checked for POPH financing, and the result is passed to the
        ' report constructor; with no enrolments it stays False.
        If dtTurma.Rows.Count > 0 Then
            Dim fkTurma As Integer = dtTurma.Rows(0).Try(Turma.Columns.Pk_Turma, 0)
            eFinanciada = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(fkTurma)
        End If

        Dim rel As New Global.Relatorios.Alunos.S01a.Relatorio(eFinanciada, "S01A")
        Dim appDal = ApplicationHelper.GetFromApplication()

        Dim logotipo As New InovarDal.DALIMAGENS.LogotiposRelatoriosEnsinoBasico(InovarDal.DALIMAGENS.LogotiposRelatoriosEnsinoBasico.Columns.Fk_Escola, 1)

        Dim frm As New Formula
        ' The completion year is printed only when its text is longer than 6 characters; otherwise
        ' it is empty.
        frm.AnoConclusao = If(habilitacoes.AnoLectivo12Ano_Texto.Length > 6, habilitacoes.AnoLectivo12Ano_Texto, "")
        ' The dialog's signature option picks the management body's role and name over those of
        ' the head of administrative services.
        If data.AssinaturaPeloOrgaoGestao Then
            frm.CargoServicosAdmin = Trim(appHelper.Escola.TipoOrgaoGestao)
            frm.ChefeSAe = Trim(appHelper.Escola.NomeOrgaoGestao)
        Else
            frm.CargoServicosAdmin = Trim(appHelper.Escola.TipoChefeServicosAdministrativos)
            frm.ChefeSAe = Trim(appHelper.Escola.NomeChefeServicos)
        End If
        ' "Curso" is removed from the curriculum name and then added back as a prefix; a name
        ' "Curso X" gives NomeCurso " X" and Ciclo "Curso  X".
        frm.Ciclo = "Curso " & habilitacoes.Nome_Curriculo.Replace("Curso", "")
        frm.ComColunaComponente = comComponente
        frm.Concelho = dados.Naturalidade.Concelho
        frm.ConcelhoEscola = UtilsNewLayout.GetLocalidadeEscola()
        frm.Concluiu_Frequenta = ConcluiuFrequenta
        ' A diploma date equal to 1 January 1900 counts as no date and prints empty.
        frm.DataDiploma = If(Utils.CData(habilitacoes.Data_Diploma) = New Date(1900, 1, 1), "", habilitacoes.Data_Diploma)
        frm.DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded()
        frm.Estrangeiro = dados.Naturalidade.Estrangeiro 'Se o aluno é de nacionalidade estrangeira.
        frm.Freguesia = dados.Naturalidade.Freguesia
        frm.MediaFinalAcessoSuperior = MediaFinalAcessoSuperior & " pontos"
        frm.MediaFinalAcessoSuperiorCursoSemEF = MediaFinalAcessoSuperiorCursoSEf & " pontos"
        frm.MediaFinalCurso = MediaFinalCurso & " valores"
        frm.MediaFinalCursoSemEF = MediaFinalCursoSEf & " valores"
        frm.Naturalidade = dados.Naturalidade.NaturalidadePais
        frm.NomeAluno = aluno.Nome
        frm.NomeCurso = habilitacoes.Nome_Curriculo.Replace("Curso", "")
        frm.NomeEscola = appDal.Escola.NomeImpressao
        frm.NomeMae = aluno.Mae
        frm.NomePai = aluno.Pai
        frm.NomePat = habilitacoes.Projecto
        frm.NProcesso = aluno.NumeroProcesso.ToString()
        frm.Tecnologico = If(eCientifico Or eArtistico, True, False)
        ' The project grade goes through CDouble and is printed with its value in words, like the
        ' averages.
        frm.NotaPat = u.CDouble(habilitacoes.PAT) & "(" & u.DaNotaPorExtenso(u.CDouble(habilitacoes.PAT)) & ")"
        frm.DescricaoPat = If(eCientifico, "PAT", "PAA")
        Dim curso As New Curso(habilitacoes.FK_Curriculo)
        Dim nt = curso.DecretoLei

        Dim dicImpIdentificacao = u.DaTiposIdentificacaoParaImpressao()
        ' The document type is looked up in the printable-type map (empty if missing), then
        ' followed by the document number and its zero-padded validity date.
        frm.DocumentoAluno = dicImpIdentificacao.Try(aluno.Id_TipoDocIdent, "") & " nº " &
                    aluno.OutroDocIdent & " com a data de validade de " & aluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
        frm.DecretoLei = nt

        frm.LivroTermosNum = habilitacoes.Livro
        frm.LivroTermosFolha = habilitacoes.Folha

        Dim ld As New List(Of Formula.Dados)
        ' Each data row becomes one Formula.Dados; Componente is read only when the table has that
        ' column and stays "" otherwise.
        For Each f As DataRow In dtDadosTurma.Rows
            Dim disc As String = f.Try("Disciplina")
            Dim comp As String = ""
            If dtDadosTurma.Columns.Contains("Componente") Then
                comp = f.Try("Componente")
            End If
            Dim n10 As String = f.Try("Nota10Ano")
            Dim n11 As String = f.Try("Nota11Ano")
            Dim n12 As String = f.Try("Nota12Ano")
            Dim nex As String = f.Try("NotaExame")
            Dim nf As String = f.Try("NotaFinal")
            Dim d As New Formula.Dados
            d.Componente = comp
            d.Disciplina = disc
            d.Nota10Ano = n10
            d.Nota11Ano = n11
            d.Nota12Ano = n12
            d.NotaExame = nex
            d.NotaFinal = nf
            ld.Add(d)
        Next
        frm.ListaDados = ld

        ' For Decreto-Lei 55 courses, both access averages are blanked after being set above, so
        ' they do not print.
        If CodigosCursoSecundario.IsDecretoLei55(curso.Codigo_Interno) Then
            frm.MediaFinalAcessoSuperior = ""
            frm.MediaFinalAcessoSuperiorCursoSemEF = ""
        End If

        ' The order matters: the Formula is bound first, then the page is added in the chosen
        ' format, and only then is the report published.
        rel.SetToReport(frm)

        AddPage(rel, data.Formato, False)

        ' _send selects whether the publish also sends the file; the returned bytes become the PDF
        ' property.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)

        ' The log is written only after publishing, using the IP, view and user captured in
        ' OnPrint.
        SaveRGPDLog(aluno)

    End Sub

    Private Sub SaveRGPDLog(aluno As IdentAluno)
        ' Nothing is logged for a missing or new student; otherwise the log records that the birth
        ' date and the identity document were reported.
        If aluno Is Nothing OrElse aluno.IsNew Then Exit Sub
        Dim camposReportados = New List(Of String)(New String() {"Data de nascimento", "Doc. Ident"})
        Dim lg = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), camposReportados, _entUtilizador)
        RGPD_Helper.SaveRGPDLog(lg)
    End Sub

End Class
