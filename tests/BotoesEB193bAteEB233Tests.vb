Imports System.Windows.Forms
Imports InovarMais.Core.Shared

''' <summary>The report buttons EB193b, EB202, EB204, EB205, EB207, EB222, EB222_X and EB233: each through its own print path, with the rows the test inserted.</summary>
Public Class BotoesEB193bAteEB233Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private ReadOnly _linhas As New Linhas
    Private Const Id As Integer = AlunoNaTurma.Id, Nome As String = AlunoNaTurma.Nome, K As Integer = 73000

    ''' <summary>The module's own loading of the session (the school year, its terms: the dialogs' dates), as the start does.</summary>
    Public Sub New()
        Vars.Variaveis.CarregaSessionHelper()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _linhas.Apaga()
        SessionHelper.GetFromSession().Report.FK_Professor = 0
        _turma.Dispose()
    End Sub

    ''' <summary>Inserts a row (the first column is its key) that goes when the test ends.</summary>
    Private Sub Linha(tabela As String, colunas As String, ParamArray valores As Object())
        _linhas.Insere(tabela, colunas, valores)
    End Sub

    ''' <summary>A subject of the class (its curricular matrix and offer) with the given name.</summary>
    Private Sub DisciplinaDaTurma(nome As String)
        Linha("disciplina", "pk_disciplina, nome, nomeextenso, nomereduzido", K, nome, nome, "DJ3")
        Linha("matrizcurricular", "pk_matrizcurricular, fk_disciplina", K, K)
        Linha("ofertacurricular", "pk_ofertacurricular, fk_matrizcurricular, fk_turma", K, K, Id)
    End Sub

    ''' <summary>A teacher with that name.</summary>
    Private Sub Docente(nome As String)
        Linha("professor", "pk_professor, nome, fk_escola", K, nome, 1)
    End Sub

    ''' <summary>Answers a combo of the dialog (PreImpressao_ComboGenerica's cmbDados), the n-th one, with its item of that text.</summary>
    Private Shared Function Combo(n As Integer, texto As String) As Action(Of Form)
        Return Sub(f)
                   Dim cb = Descendentes(f).OfType(Of ComboBox)().Where(Function(c) c.Name = "cmbDados").ElementAt(n)
                   cb.SelectedIndex = Enumerable.Range(0, cb.Items.Count).First(Function(i) cb.GetItemText(cb.Items(i)) = texto)
               End Sub
    End Function

    ''' <summary>
    ''' The count of summaries by teacher (Excel) of two lessons of 90 minutes summarised in the dialog's dates: as lesson times, or, by
    ''' class, as hours, as the dialog chose.
    ''' </summary>
    <Theory>
    <InlineData("Não", "Número de tempos", "Tempos", "Docente J3 Sumariante</t></is></c><c r=""B4"" t=""inlineStr""><is><t xml:space=""preserve"">2<")>
    <InlineData("Sim", "Totais de horas", "Horas", "Docente J3 Sumariante</t></is></c><c r=""B4"" t=""inlineStr""><is><t xml:space=""preserve"">TT</t></is></c><c r=""C4"" t=""inlineStr""><is><t xml:space=""preserve"">3<")>
    Public Sub EB204_conta_os_sumarios_do_docente(porTurma As String, valores As String, coluna As String, celulas As String)
        Docente("Docente J3 Sumariante")
        Linha("horario", "pk_horario, dia, fk_professor, fk_turma, horainicio, horatermo", K, New Date(2026, 10, 6), K, Id, "10:00", "11:30")
        Linha("sumario", "pk_sumario, fk_horario, fk_professor, data, texto", K, K, K, Today, "Frações J3")
        Linha("sumario", "pk_sumario, fk_horario, fk_professor, data, texto", K + 1, K, K, Today.AddDays(-1), "Decimais J3")
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB204)), avisos,
                                           Sub(f)
                                               Combo(0, porTurma)(f)
                                               Combo(1, valores)(f)
                                           End Sub)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains(">" & coluna & "<") AndAlso texto.Contains(celulas), texto & " / " & avisos)
    End Sub

    ''' <summary>
    ''' The overtime (Excel), 2.5 hours taught and 1 not on the same day: all registered of the session's teacher, or only those taught
    ''' of all the teachers with overtime: the teacher and his total.
    ''' </summary>
    <Theory>
    <InlineData("Registadas", False, "3[,.]5")>
    <InlineData("Lecionadas", True, "2[,.]5")>
    Public Sub EB233_exporta_as_horas_extra_do_docente(horas As String, todos As Boolean, total As String)
        Docente("Docente J3 Extra")
        Linha("horaextraprofessor", "pk_horaextraprofessor, fk_professor, data, horas, lecionada, descricao", K, K, Today, 2.5D, True, "Reforço J3")
        Linha("horaextraprofessor", "pk_horaextraprofessor, fk_professor, data, horas, lecionada, descricao", K + 1, K, Today, 1D, False, "Substituição J3")
        If Not todos Then SessionHelper.GetFromSession().Report.FK_Professor = K
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB233)), avisos,
                                           Sub(f)
                                               Combo(0, horas)(f)
                                               Descendentes(Descendentes(f).OfType(Of PreImpressao_TodosDocentes)().Single()).OfType(Of CheckBox)().Single().Checked = todos
                                           End Sub)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains("Docente J3 Extra"), texto & " / " & avisos)
        Assert.Matches("Total</t></is></c><c r=""C\d+"" t=""inlineStr""><is><t xml:space=""preserve"">" & total & "<", texto)
    End Sub

    ''' <summary>The planning of all the class's subjects: the subject and its planned content.</summary>
    <Fact>
    Public Sub EB207_imprime_a_planificacao_das_disciplinas_da_turma()
        DisciplinaDaTurma("Geometria J3")
        Linha("planificacaoconteudo", "pk_planificacaoconteudo, anolectivo, profissional, fk_turma, fk_disciplina, conteudo, totalsumarios, numeroordem", K, AlunoNaTurma.Ano, True, Id, K, "Triângulos J3", 6, 1)
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB207), "Triângulos J3", Sub(f) Descendentes(f).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbtnSim").Checked = True)
    End Sub

    ''' <summary>The assessment sheet of the class (1st term), with the full name chosen in the dialog: the student.</summary>
    <Fact>
    Public Sub EB202_imprime_a_pauta_com_o_aluno()
        DisciplinaDaTurma("Ciências J3")
        Linha("avaliacaodisciplina", "pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota", K, Id, K, 1, "4")
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB202), Nome, Sub(f) Descendentes(f).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbtnCompleto").Checked = True)
    End Sub

    ''' <summary>The student concluded the 9th year (his enrolment's situation) with a 3rd-term grade in the class's subject, and his 3rd-cycle record of the year.</summary>
    Private Sub ConcluiuO9Ano()
        Executa("UPDATE turma SET fk_ano = 13 WHERE pk_turma = @p0", Id)
        Executa("UPDATE matricula SET fk_situacaodamatricula = 4 WHERE pk_matricula = @p0", Id)
        DisciplinaDaTurma("Físico-Química J3")
        Linha("avaliacaodisciplina", "pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota", K, Id, K, 3, "5")
        Linha("habilitacoes3ciclo", "pk_habilitacoes3ciclo, fk_aluno, anolectivo9ano, datadiploma", K, Id, AlunoNaTurma.Ano, #6/30/2027#)
    End Sub

    ''' <summary>The 3rd-cycle certificate of the chosen student who concluded it: his name and the subject.</summary>
    <Fact>
    Public Sub EB222_imprime_o_certificado_do_aluno_que_concluiu_o_ciclo()
        ConcluiuO9Ano()
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB222)), avisos, AddressOf EmPdf)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains(Nome) AndAlso texto.Contains("Físico-Química J3"), texto & " / " & avisos)
    End Sub

    ''' <summary>The certificates of the students ticked in the list of those with the 3rd cycle of the year (downloaded): the student's.</summary>
    <Fact>
    Public Sub EB222_X_descarrega_o_certificado_do_aluno_escolhido_na_lista()
        ConcluiuO9Ano()
        Dim texto = DescarregaEmMassa(GetType(EB222_X), GetType(JCertificadosBasicoMassa), "EB222*.pdf")
        Assert.NotNull(texto)
        Assert.Contains(Nome, texto)
    End Sub

    ''' <summary>The class's plan (its extra data names it), of the class of a course, with a text section that the class answered.</summary>
    Private Sub PlanoComTexto(texto As String)
        Linha("curso", "pk_curso, nome", K, "Ensino Básico J3")
        Executa("UPDATE turma SET fk_curso = @p0 WHERE pk_turma = @p1", K, Id)
        Linha("dadosextraturma", "fk_turma, aplicacao, dados", Id, "EB", "{""ConfigTurmaPlano"":{""IdPlano"":" & K & "}}")
        Linha("configuradorplanoturma", "pk_configuradorplanoturma, fk_plano, descricao, seccao, tipo, ordem, ativo",
              K, K, "Observações J3", CInt(InovarDal.IdentOrmModel.ConfiguradorPlanoTurma.Seccoes.Outro), CInt(InovarDal.IdentOrmModel.ConfiguradorPlanoTurma.Tipos.CaixaTexto), 1, True)
        Linha("comentarioplanoturma", "pk_comentarioplanoturma, fk_turma, aplicacao, fk_configuradorplanoturma, comentario", K, Id, CInt(AppItem.EnsinoBasico), K, texto)
    End Sub

    ''' <summary>The class plan, in PDF: the section's title and the class's answer.</summary>
    <Fact>
    Public Sub EB205_imprime_o_plano_de_turma_com_a_resposta_da_turma()
        PlanoComTexto("Turma participativa J3")
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB205)), avisos, AddressOf EmPdf)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains("Observações J3") AndAlso texto.Contains("Turma participativa J3"), texto & " / " & avisos)
    End Sub

    ''' <summary>The class plan's criteria section, with the school's criteria of the subject in the year's annual organisation: the instrument.</summary>
    <Fact>
    Public Sub EB205_imprime_os_criterios_da_organizacao_anual()
        PlanoComTexto("Turma participativa J3")
        Linha("configuradorplanoturma", "pk_configuradorplanoturma, fk_plano, descricao, seccao, tipo, ordem, ativo",
              K + 1, K, "Critérios J3", CInt(InovarDal.IdentOrmModel.ConfiguradorPlanoTurma.Seccoes.Criterios), CInt(InovarDal.IdentOrmModel.ConfiguradorPlanoTurma.Tipos.CaixaTexto), 2, True)
        DisciplinaDaTurma("Geografia J3")
        Linha("organizacao", "pk_organizacao, anoletivo, tipo, designacao", K, AlunoNaTurma.Ano, CInt(InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Anual), "Anual J3")
        Linha("dominio", "pk_dominio, designacao", K, "Conhecimentos J3")
        Linha("subdominio", "pk_subdominio, designacao", K, "Teste escrito J3")
        Linha("criteriosavalv2", "pk_criteriosavalv2, aplicacao, fk_curso, anoletivo, fk_organizacao, fk_disciplina, fk_dominio, fk_subdominio, peso",
              K, CInt(AppItem.EnsinoBasico), K, AlunoNaTurma.Ano, K, K, K, K, 60)
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB205)), avisos, AddressOf EmPdf)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains("Teste escrito J3"), texto & " / " & avisos)
    End Sub

    ''' <summary>The class plan's class-list section of a pre-school class (level 1): its list is told the class is pre-school (valor1), as EB030's own print is.</summary>
    <Fact>
    Public Sub EB205_relacao_de_turma_do_pre_escolar_usa_o_modelo_do_pre_escolar()
        PlanoComTexto("Turma participativa J3")
        Executa("UPDATE turma SET fk_nivelensino = @p0 WHERE pk_turma = @p1", CInt(InovarServices.EnsinoBasico.NivelEnsino.Pre_Escolar), Id)
        Linha("configuradorplanoturma", "pk_configuradorplanoturma, fk_plano, descricao, seccao, tipo, ordem, ativo",
              K + 1, K, "Relação J3", CInt(InovarDal.IdentOrmModel.ConfiguradorPlanoTurma.Seccoes.RecolhaTextoCriterios), CInt(InovarDal.IdentOrmModel.ConfiguradorPlanoTurma.Tipos.CaixaTexto), 2, True)
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB205)), avisos, AddressOf EmPdf)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains("Relação J3"), texto & " / " & avisos)
        Assert.Contains("valor1: True", texto)
    End Sub

    ''' <summary>The file that the button hands to the bus after its dialog (a window of the type) is answered by trata.</summary>
    Private Shared Function PelaJanela(tipo As Type, janela As Type, trata As Action(Of Form)) As String
        Dim impresso As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            AoAbrir(Function(f) janela.IsInstanceOfType(f), trata, Sub() JanelaPrincipal.NovoBotao(tipo).Print(False))
            Aguarda(20, Function() impresso.Ficheiro IsNot Nothing)
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Return If(impresso.Ficheiro Is Nothing, "(sem ficheiro)", BotoesEB169AteEB231Tests.Texto(impresso.Ficheiro))
    End Function

    ''' <summary>The characterisation in figures of the classes of the questionnaire ticked in its dialog: the question and the student's answer.</summary>
    <Fact>
    Public Sub EB193b_imprime_as_respostas_das_turmas_do_questionario()
        Executa("UPDATE turma SET fk_escola = @p0 WHERE pk_turma = @p1", ApplicationHelper.GetFromApplication().Escola.ID, Id)
        Linha("dadosextraturma", "fk_turma, aplicacao, dados", Id, "EB", "{""ConfigTurmaCaracterizacao"":{""IdQuestionario"":""J3Q""}}")
        Linha("caracterizacao_questionario", "id, ano_letivo, nome", "J3Q", AlunoNaTurma.Ano, "Questionário J3")
        Linha("caracterizacao_pergunta", "id_questionario, categoria, legenda, propriedade", "J3Q", "Transporte", "Como vens para a escola? J3", "TransporteJ3")
        Linha("caracterizacao_resposta", "id_questionario, ano_letivo, processo, propriedade, valor", "J3Q", AlunoNaTurma.Ano, 94017, "TransporteJ3", "Bicicleta J3")
        Dim texto = PelaJanela(GetType(EB193b), GetType(JEscolheQuestionarioETurmas),
                               Sub(f)
                                   Descendentes(f).OfType(Of CheckBox)().Single(Function(c) c.Name = "chkBoxSelecionarTodos").Checked = True
                                   CType(Descendentes(f).Single(Function(c) c.Name = "btImprimir"), Button).PerformClick()
                               End Sub)
        Assert.Contains("Como vens para a escola? J3", texto)
        Assert.Contains("Bicicleta J3", texto)
    End Sub

    ''' <summary>With nothing chosen in the session (class, student, teacher), each report warns what it lacks and prints nothing.</summary>
    <Theory>
    <InlineData(GetType(EB202), "Não selecionou a turma.")>
    <InlineData(GetType(EB205), "Não selecionou a turma.")>
    <InlineData(GetType(EB207), "Não selecionou a turma.")>
    <InlineData(GetType(EB222), "Não selecionou o(a) aluno(a).")>
    <InlineData(GetType(EB233), "Não selecionou o(a) docente.")>
    Public Sub Sem_selecao_avisa_e_nao_imprime(tipo As Type, aviso As String)
        Dim report = SessionHelper.GetFromSession().Report
        report.FK_Turma = 0
        report.Turmas = New Dictionary(Of Integer, String)
        report.FK_Aluno = 0
        report.Matriculas = New Dictionary(Of Integer, Integer)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), aviso)
    End Sub

    ''' <summary>
    ''' What the report rests on is missing for the chosen class or student (a plan for the class, the 3rd cycle concluded, a subject
    ''' with students' rows): it says so and prints nothing.
    ''' </summary>
    <Theory>
    <InlineData(GetType(EB205), "A turma selecionada não tem um plano configurado.")>
    <InlineData(GetType(EB222), "ainda não completou o ciclo")>
    <InlineData(GetType(EB202), "Não existem registos para imprimir")>
    Public Sub Sem_o_que_o_relatorio_pede_avisa_e_nao_imprime(tipo As Type, aviso As String)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), aviso)
    End Sub

    ''' <summary>
    ''' The statistics of the 3rd term's sheet of a 3rd-cycle class: a final grade of 2 counts at its level, as a negative,
    ''' so the subject's negatives are 100%.
    ''' </summary>
    <Fact>
    Public Sub EB202_com_estatistica_conta_a_negativa_no_seu_nivel()
        Executa("UPDATE turma SET fk_nivelensino = @p0 WHERE pk_turma = @p1", CInt(InovarServices.EnsinoBasico.NivelEnsino.TerceiroCiclo), Id)
        DisciplinaDaTurma("Inglês J3")
        Linha("avaliacaodisciplina", "pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota", K, Id, K, 3, "2")
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB202)), avisos,
                                           Sub(f)
                                               Descendentes(f).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbt3Periodo").Checked = True
                                               Descendentes(Descendentes(f).OfType(Of PreImpressao_Estatistica)().Single()).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbtnSim").Checked = True
                                           End Sub)
        Assert.True(texto IsNot Nothing, avisos)
        Assert.Matches("Níveis iguais a 2\s+1\s+1", texto)
        Assert.Contains("100%", texto)
    End Sub

    ''' <summary>Without all the class's subjects, the planning holds only the subject chosen in the session.</summary>
    <Fact>
    Public Sub EB207_sem_todas_as_disciplinas_imprime_so_a_escolhida()
        DisciplinaDaTurma("Geometria J3")
        Linha("disciplina", "pk_disciplina, nome, nomeextenso", K + 1, "Álgebra J3", "Álgebra J3")
        Linha("matrizcurricular", "pk_matrizcurricular, fk_disciplina", K + 1, K + 1)
        Linha("ofertacurricular", "pk_ofertacurricular, fk_matrizcurricular, fk_turma", K + 1, K + 1, Id)
        Linha("planificacaoconteudo", "pk_planificacaoconteudo, anolectivo, profissional, fk_turma, fk_disciplina, conteudo", K, AlunoNaTurma.Ano, True, Id, K, "Triângulos J3")
        Linha("planificacaoconteudo", "pk_planificacaoconteudo, anolectivo, profissional, fk_turma, fk_disciplina, conteudo", K + 1, AlunoNaTurma.Ano, True, Id, K + 1, "Equações J3")
        Dim report = SessionHelper.GetFromSession().Report
        Dim antes = report.FK_Disciplina
        report.FK_Disciplina = K + 1
        Try
            Dim avisos As String = Nothing
            Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB207)), avisos)
            Assert.True(texto IsNot Nothing AndAlso texto.Contains("Equações J3"), texto & " / " & avisos)
            Assert.DoesNotContain("Triângulos J3", texto)
        Finally
            report.FK_Disciplina = antes
        End Try
    End Sub

    ''' <summary>The list of students with the 3rd cycle of the year refuses to print with none ticked, or for a ticked student who did not conclude it (named).</summary>
    <Theory>
    <InlineData(False, "Não selecionou nenhum aluno.")>
    <InlineData(True, "94017 - Quitéria Turma Teste")>
    Public Sub EB222_X_sem_aluno_concluido_escolhido_avisa(marca As Boolean, aviso As String)
        Linha("habilitacoes3ciclo", "pk_habilitacoes3ciclo, fk_aluno, anolectivo9ano", K, Id, AlunoNaTurma.Ano)
        Dim texto As String = Nothing
        AoAbrir(Function(f) TypeOf f Is JCertificadosBasicoMassa,
                Sub(f)
                    If marca Then Descendentes(f).OfType(Of DataGridView)().Single().Rows.Cast(Of DataGridViewRow)().Single(Function(r) CInt(r.Tag) = Id).Cells(0).Value = True
                    texto = AvisoDe(Sub() CType(Descendentes(f).Single(Function(c) c.Name = "btnPrint"), Button).PerformClick())
                    f.Close()
                End Sub,
                Sub() JanelaPrincipal.NovoBotao(GetType(EB222_X)).Print(False))
        Assert.Contains(aviso, texto)
    End Sub

    ''' <summary>The questionnaire's dialog with no class ticked warns and prints nothing.</summary>
    <Fact>
    Public Sub EB193b_sem_turma_escolhida_avisa()
        Executa("UPDATE turma SET fk_escola = @p0 WHERE pk_turma = @p1", ApplicationHelper.GetFromApplication().Escola.ID, Id)
        Linha("dadosextraturma", "fk_turma, aplicacao, dados", Id, "EB", "{""ConfigTurmaCaracterizacao"":{""IdQuestionario"":""J3Q""}}")
        Linha("caracterizacao_questionario", "id, ano_letivo, nome", "J3Q", AlunoNaTurma.Ano, "Questionário J3")
        Dim texto As String = Nothing
        AoAbrir(Function(f) TypeOf f Is JEscolheQuestionarioETurmas,
                Sub(f)
                    texto = AvisoDe(Sub() CType(Descendentes(f).Single(Function(c) c.Name = "btImprimir"), Button).PerformClick())
                    f.Close()
                End Sub,
                Sub() JanelaPrincipal.NovoBotao(GetType(EB193b)).Print(False))
        Assert.Equal("Não selecionou qualquer turma.", texto)
    End Sub

End Class
