' Two report buttons are defined here. EB189 prints a vocational qualifications certificate for
' the student selected in the session. It checks that a student is chosen and records the caller's
' identity and IP for a data-protection log. It then opens the pre-print dialog, passing
' GenerateReport as the callback that builds one row per graded module, publishes the report and
' writes the log. EB190 prints guardian address labels: GetData turns the dialog's group choice
' into class names mapped to student IDs, and the second GenerateReport builds one label per
' student. In both classes, Print(send) sets the send flag before printing, and the published
' bytes end up in PDF.
Imports InovarAlunos.Relatorios
Imports InovarDal.DALIDENT
Imports InovarDal.DALINOVAR
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Extensions
Imports InovarMais.Core
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Vocacional
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos.EB189

''' <summary>
''' Certificate button; it also implements IHaveDadosSensiveis because generating the report writes
''' an access log for the student's birth date and ID document.
''' </summary>
Public Class EB189
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Defaults to True and is overwritten by Print(send) before printing; it is read only when the
    ''' report is published.
    ''' </summary>
    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    ''' <summary>
    ''' Format and extension come from the dialog's choice in GenerateReport and are reused by
    ''' AddPage and PublishReport.
    ''' </summary>
    Private _formato As DownloadContentType
    Private _extensao As String
    ''' <summary>
    ''' The user entity, IP and view name are captured in Print, before the dialog opens, and are
    ''' read later by SaveRGPDLog.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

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

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB189")
        ButtonToolTip = "Certidão de habilitações vocacional"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns a new empty array on each call, so this report lists no teaching levels.
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value is first set to False so the dictionary has a key for each; only
            ' Alunos and Aluno are then switched on.
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data(e) = False
            Next

            data(ReportDataNeeded.Alunos) = True
            data(ReportDataNeeded.Aluno) = True
            Return data

        End Get
    End Property

    Private Sub Print()
        ' A value of 0 means no student is selected: the user is warned and neither the audit data
        ' nor the dialog is touched.
        If SessionHelper.GetFromSession.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
        ' The dialog offers only the PDF/DOC choice; GenerateReport receives the resulting
        ' PrePrintDTO.
        PrePrint.Open(AddressOf GenerateReport, {PrePrint.Opcao.PDF_DOC})
    End Sub

    Private Sub GenerateReport(data As PrePrintDTO)
        Dim alunoID As Integer = SessionHelper.GetFromSession.Report.FK_Aluno
        _formato = data.Formato
        _extensao = data.Extensao
        'primeiro vou crirar um relatorio em branco e adicionar as paginas 1 a 1
        Dim relatorio As New Relatorios.Alunos.EB189.Relatorio
        Dim l As New List(Of Formula)

        Dim objAluno As New IdentAluno(alunoID)
        Dim ServiceMoradaNaturalidade As New InovarServices.EnsinoBasico.AlunoService()
        Dim alunoDadosMNat As DTOMoradaNaturalidadeAluno = ServiceMoradaNaturalidade.Get_DadosMoradaNaturalidade(alunoID)
        Dim habilitacoes = New HabilitacaoService().GetHabilitacao(alunoID)
        ' Only the first qualification whose course matches the course chosen in the session is
        ' used; if there is none, the method returns with a warning, so no report is published and
        ' no log is written.
        Dim habilitacaoCurso = habilitacoes.FirstOrDefault(Function(x) x.FK_Curso = SessionHelper.GetFromSession().Report.IDCursoSelecionadoHabilitacoesDoVocacional)
        If habilitacaoCurso Is Nothing Then
            MyMsg.W("O aluno selecionado não tem uma habilitação no ensino vocacional.")
            Return
        End If
        Dim identTipos As Type = GetType(TipoIdentificacaoEnum)

        Dim avaliacoes As New Dictionary(Of String, String)
        ' These grade types are used below to find the description of non-numeric grades for the
        ' legend.
        Dim listaTipoAvaliao As List(Of DTOTipoAvaliacao) = AvaliacaoSecundario.GetNotasCEIPositivas()

        ' Rows are produced in discipline order and, within each discipline, in FK_Ano order.
        For Each disciplina In habilitacaoCurso.Disciplinas.OrderBy(Function(x) x.Ordem)
            For Each modulo In disciplina.Modulos.OrderBy(Function(x) x.FK_Ano)
                ' Modules with a null or blank grade produce no row; if no module is graded,
                ' SetToReport receives an empty list.
                If modulo.NotaModulo IsNot Nothing AndAlso modulo.NotaModulo.Trim <> "" Then

                    Dim nomeTipoIdent As String = ""
                    ' The identification type depends only on the student; a value that is not
                    ' defined in TipoIdentificacaoEnum leaves the name empty.
                    Dim tipoIdent As TipoIdentificacaoEnum = CType(objAluno.Id_TipoDocIdent, TipoIdentificacaoEnum)
                    If [Enum].IsDefined(identTipos, tipoIdent) Then nomeTipoIdent = CType(tipoIdent, [Enum]).GetDescription

                    Dim nomeCurso As String = habilitacaoCurso.Curso
                    ' Select Case True applies only the first matching case, e.g. "Vocacional -
                    ' Cozinha" becomes "Cozinha". A name matching none of the cases is kept
                    ' unchanged.
                    Select Case True
                        Case habilitacaoCurso.Curso.Contains("Curso Vocacional ")
                            nomeCurso = Replace(habilitacaoCurso.Curso, "Curso Vocacional", "")
                        Case habilitacaoCurso.Curso.Contains("Vocacional - ")
                            nomeCurso = Replace(habilitacaoCurso.Curso, "Vocacional - ", "")
                        Case habilitacaoCurso.Curso.Contains("<Curso vazio>")
                            nomeCurso = Replace(habilitacaoCurso.Curso, "<Curso vazio>", "")
                        Case habilitacaoCurso.Curso.Contains("<")
                            nomeCurso = Replace(habilitacaoCurso.Curso, "<", "")
                        Case habilitacaoCurso.Curso.Contains(">")
                            nomeCurso = Replace(habilitacaoCurso.Curso, ">", "")
                        Case Not habilitacaoCurso.Curso.Contains("Curso Vocacional ") AndAlso habilitacaoCurso.Curso.Contains("Vocacional ")
                            nomeCurso = Replace(habilitacaoCurso.Curso, "Vocacional ", "")
                    End Select

                    Dim formula As New Formula()
                    formula.Nome = objAluno.Nome
                    formula.NomePai = objAluno.Pai
                    formula.NomeMae = objAluno.Mae
                    formula.DataNascimento = objAluno.Nascimento.To_ddmmyyyy_ZeroPadded()

                    ' The placeholder "<Por preencher>" becomes empty; any other value has its
                    ' angle brackets stripped, e.g. "<Sé>" becomes "Sé".
                    formula.Freguesia = If(alunoDadosMNat.Naturalidade.Freguesia = "<Por preencher>", "", alunoDadosMNat.Naturalidade.Freguesia).Replace("<", "").Replace(">", "")

                    formula.Concelho = alunoDadosMNat.Naturalidade.Concelho
                    formula.TipoIdentificacao = nomeTipoIdent
                    formula.NumIdentificacao = objAluno.OutroDocIdent
                    formula.NomeCurso = nomeCurso
                    formula.NProcesso = objAluno.NumeroProcesso.ToString()
                    formula.DesignacaoServicos = ApplicationHelper.GetFromApplication.Escola.TipoChefeServicosAdministrativos
                    formula.NomeServicos = ApplicationHelper.GetFromApplication.Escola.NomeChefeServicos
                    formula.Disciplina = disciplina.NomeDisciplina
                    formula.Ano = modulo.Ano
                    formula.NumeroModulo = ""
                    formula.NomeModulo = modulo.NomeModulo
                    formula.Nota = modulo.NotaModulo
                    formula.DataNota = modulo.DataNotaModulo.To_ddmmyyyy_ZeroPadded("")
                    formula.IDRelatorio = "EB189"

                    l.Add(formula)

                    ' A non-numeric grade is looked up by its trimmed value. A match adds one
                    ' legend entry per distinct value; a grade with no match gets no entry.
                    If Not IsNumeric(modulo.NotaModulo) Then
                        'preciso de obter a descrçao da avaliação textual
                        Dim ta As DTOTipoAvaliacao = listaTipoAvaliao.FirstOrDefault(Function(x) x.Valor = modulo.NotaModulo.Trim())
                        If ta Is Nothing = False Then
                            If Not avaliacoes.ContainsKey(ta.Valor) Then avaliacoes.Add(ta.Valor, ta.Descricao)
                        End If
                    End If

                End If
            Next
        Next

        Dim legenda As String = String.Empty
        If avaliacoes.Any() Then
            ' For example, entries A→Alfa and B→Beta give "Legenda: A-Alfa, B-Beta"; with no
            ' textual grades the legend stays empty.
            legenda = "Legenda: " + String.Join(", ", avaliacoes.Select(Function(x) $"{x.Key}-{x.Value}"))
        End If
        ' The order matters: the rows and legend are set, the page is added in the chosen format,
        ' and only then is the report published into PDF.
        relatorio.SetToReport(l, legenda)
        AddPage(relatorio, _formato)
        PublishReport()

        ' The log is written only after a successful publish, using the values captured in Print.
        SaveRGPDLog(objAluno)
    End Sub

    Private Sub PublishReport()
        ' The file is named after the short report name; the result goes into the backing field of
        ' the read-only PDF property.
        _PDF = PublishWithFileName(_send, _formato, _extensao, NomeReduzidoRelatorio)
    End Sub

    Private Sub SaveRGPDLog(aluno As IdentAluno)
        ' Null or not-yet-saved students are not logged; the audited fields are always the birth
        ' date and the identification document.
        If aluno Is Nothing Then Exit Sub
        If aluno.IsNew Then Exit Sub

        Dim camposAuditar As List(Of String) = {"Data de nascimento", "Doc. Ident"}.ToList
        Dim rgpdLog = RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), camposAuditar, _entUtilizador)
        RGPD_Helper.SaveRGPDLog(rgpdLog)
    End Sub

End Class

''' <summary>
''' Guardian address-label button; unlike EB189 it writes no data-protection log and leaves the
''' publish format at its default.
''' </summary>
Public Class EB190
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB190")
        ButtonToolTip = "Etiquetas morada Enc. Educação"
        SetActionToPrintClick(AddressOf Print)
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

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e In [Enum].GetValues(GetType(ReportDataNeeded))
                data(e) = False
            Next

            data(ReportDataNeeded.Alunos) = True
            data(ReportDataNeeded.Aluno) = True
            Return data

        End Get
    End Property

    Private Sub Print()
        ' The dialog asks which group of students to print; the result is handed to
        ' GenerateReport(PrePrintDTO).
        PrePrint.Open(AddressOf GenerateReport, {PrePrint.Opcao.EscolheGrupoAlunos})
    End Sub

    Private Sub GenerateReport(data As PrePrintDTO)
        Dim inputDados As MyData = GetData(data)
        ' Only the presence of classes is checked, so a class with an empty student list passes
        ' this check and simply yields no labels.
        If inputDados.TurmasAlunos Is Nothing OrElse Not inputDados.TurmasAlunos.Any Then
            MyMsg.W("Não existem registos a imprimir.")
            Exit Sub
        End If
        ' The MyData argument selects the overload that builds the labels.
        GenerateReport(inputDados)
    End Sub

    Private Function GetData(data As PrePrintDTO) As MyData
        Dim srv As New InovarServices.EnsinoBasico.TurmaService()
        Dim turmasAlunos As New Dictionary(Of String, List(Of Integer))
        Dim session As SessionHelper = SessionHelper.GetFromSession
        Dim todasTurmas As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

        If data.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.TodosAlunos Then
            Dim turmas As List(Of DTOTurmas) = srv.DaListaTurmas(1, session.AnoLectivo.Inteiro)
            For Each turma In turmas
                todasTurmas(turma.PK_Turma) = turma.NomeTurma
            Next
            data.TodosAlunos = True
        Else
            ' With FK_Turma at 0, no class is added, the result is empty and the caller shows the
            ' warning.
            If session.Report.FK_Turma > 0 Then todasTurmas(session.Report.FK_Turma) = srv.DaNomeTurmaComAnoSimples(session.Report.FK_Turma)
            data.TodosAlunos = data.EscolheAlunos_Tipo = PreImpressao_EscolheAlunos.Tipo.TodosAlunosTurma
        End If

        For Each t In todasTurmas
            Dim alunosIDs As New List(Of Integer)

            If data.TodosAlunos Then
                Dim srvMatricula As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService()
                Dim ma = srvMatricula.Get_PKsMatriculaEAlunoDaTurma(t.Key)
                For Each m In ma
                    alunosIDs.Add(m.Value)
                Next
            Else
                If session.Report.FK_Aluno > 0 Then
                    alunosIDs.Add(session.Report.FK_Aluno)
                End If
            End If

            ' Entries are keyed by class name, so two classes with the same name leave only the
            ' later list.
            turmasAlunos(t.Value) = alunosIDs
        Next

        Return New MyData(turmasAlunos, session.AnoLectivo.Inteiro, data)
    End Function

    Private Sub GenerateReport(data As MyData)
        Dim srvMatricula As New InovarServices.EnsinoBasico.MatriculaService()
        Dim relatorio As New Relatorios.Alunos.EB190.Relatorio
        Dim l As New List(Of Relatorios.Alunos.EB190.Relatorio.Formula)

        For Each turma In data.TurmasAlunos
            For Each alunoID In turma.Value
                Dim objAluno As New IdentAluno(alunoID)
                Dim srv As New InovarServices.EnsinoBasico.MatriculaService()
                ' The enrolment is looked up for each student in the school year carried by
                ' MyData, and the guardian's address is read from it.
                Dim matID As Integer = srv.GetPKMatricula(alunoID, data.AnoLetivo)
                Dim encInfo As DTOEncEducacao = srv.DaDadosEncarregadoEducacaoPelaMatricula(matID)

                Dim formula = New Relatorios.Alunos.EB190.Relatorio.Formula
                formula.Nome = objAluno.Nome
                formula.Processo = objAluno.NumeroProcesso
                formula.Turma = turma.Key
                formula.Morada = encInfo.Residencia
                formula.Localidade = encInfo.Localidade
                ' The postal code joins its two parts with a dash, e.g. "1000" and "001" give
                ' "1000-001".
                formula.CodPostal = encInfo.CP4 + "-" + encInfo.CP3

                l.Add(formula)
            Next
        Next

        relatorio.SetToReport(l)
        AddPage(relatorio)
        PublishReport()
    End Sub

    Private Sub PublishReport()
        _PDF = Publish(_send)
    End Sub

    ''' <summary>
    ''' Carries the chosen grouping, the school year and the dialog settings from GetData to
    ''' GenerateReport.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Config As PrePrintDTO
        Public Property AnoLetivo As Integer
        ''' <summary>
        ''' The initial empty dictionary is replaced by the constructor's argument.
        ''' </summary>
        Public Property TurmasAlunos As Dictionary(Of String, List(Of Integer)) = New Dictionary(Of String, List(Of Integer))

        Public Sub New(turmasAlunos As Dictionary(Of String, List(Of Integer)), anoLetivo As Integer, config As PrePrintDTO)
            Me.TurmasAlunos = turmasAlunos
            Me.AnoLetivo = anoLetivo
            Me.Config = config
        End Sub

    End Class

End Class
