Imports System.Windows.Forms

''' <summary>
''' The professional buttons CT2_profissional and P051-P082xls, made as the start makes them, print the
''' rows that each test adds for the fixture's student and class.
''' </summary>
Public Class BotoesProfissionalP051AteP082Tests
    Implements IDisposable

    Private Const Id As Integer = 85000, Empresa As String = "Empresa Quitéria Teste"
    Private Const Disciplina As String = "Robótica Quitéria", Modulo As String = "Sensores Quitéria", Professor As String = "Teodósio Docente Quitéria"
    Private Shared ReadOnly TabelasCurso As String() = {"calendarioepocarecuperacao", "horario", "tempotipofalta", "linhamatriculafalta", "tipofalta", "provarecuperacao", "epocarecuperacao", "professorsumario", "linhamatriculamodulo",
        "linhamatricula", "distribuicaomodulo", "modulocurricular", "ofertaturno", "ofertacurricular", "distribuicaocurricular", "matrizcurricular", "disciplina", "componenteformacao", "curso", "habilitacao"}
    Private ReadOnly _turma As New AlunoNaTurma()
    Private _ano As Object()

    Public Sub New()
        Limpa()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
        BotoesProfissionalP003bAteP070Tests.RepoeCursoNaSessao(_ano)
        Dim sessao = SessionHelper.GetFromSession()
        sessao.ReportProfissional.Reporting_FK_EmpresaSeleccionada = 0
        sessao.ReportProfissional.Reporting_FK_Aluno_FK_TurmaFCTEmpresas = Nothing
        sessao.ReportProfissional.Reporting_MomentoAvaliacaoIntercalar = Nothing
        sessao.ReportProfissional.Reporting_PK_MomentoAvaliacaoIntercalar = ""
        sessao.Report.FK_Professor = 0
        _turma.Dispose()
    End Sub

    Private Shared Sub Limpa()
        For Each t In {"profissional.alunofctestagio pk_alunofctestagio", "profissional.matriculaalunofct pk_matriculaalunofct", "profissional.empresa pk_empresa",
                       "profissional.protocoloempresaclausula pk_protocoloempresaclausula", "profissional.protocoloempresa pk_protocoloempresa",
                       "profissional.regulamentoescola pk_regulamentoescola"}
            Dim partes = t.Split(" "c)
            Executa($"DELETE FROM {partes(0)} WHERE {partes(1)} = @p0", Id)
        Next
        ApagaCurso()
    End Sub

    Private Shared Sub ApagaCurso()
        For Each t In TabelasCurso
            Executa($"DELETE FROM profissional.{t} WHERE pk_{t} = @p0", Id)
        Next
        Executa("DELETE FROM professor WHERE pk_professor = @p0", Id)
    End Sub

    ''' <summary>
    ''' The class's course: one subject with one module offered to the class, the student enrolled in it with a grade,
    ''' one lesson given by a teacher, an absence and a make-up exam of the module; the session's course slots and terms.
    ''' </summary>
    Private Sub Curso()
        Executa("INSERT INTO profissional.curso (pk_curso, designacao) VALUES (@p0, 'Curso Técnico H5')", Id)
        Executa("UPDATE profissional.turma SET fk_curso = @p0, anocurricular = 1 WHERE pk_turma = @p1", Id, AlunoNaTurma.Id)
        Executa("INSERT INTO profissional.componenteformacao (pk_componenteformacao, descricao, ordem) VALUES (@p0, 'Técnica', 3)", Id)
        Executa("INSERT INTO profissional.disciplina (pk_disciplina, nomeextenso, sigla) VALUES (@p0, @p1, 'RQ')", Id, Disciplina)
        Executa("INSERT INTO profissional.matrizcurricular (pk_matrizcurricular, fk_componenteformacao, fk_disciplina, fk_curso, ordem, cargahoraria) VALUES (@p0, @p0, @p0, @p0, 1, 100)", Id)
        Executa("INSERT INTO profissional.distribuicaocurricular (pk_distribuicaocurricular, ano, fk_matrizcurricular, cargahoraria) VALUES (@p0, 1, @p0, 100)", Id)
        Executa("INSERT INTO profissional.ofertacurricular (pk_ofertacurricular, fk_distribuicaocurricular, fk_turma) VALUES (@p0, @p0, @p1)", Id, AlunoNaTurma.Id)
        Executa("INSERT INTO profissional.ofertaturno (pk_ofertaturno, fk_ofertacurricular, designacao) VALUES (@p0, @p0, 'Turno')", Id)
        Executa("INSERT INTO profissional.modulocurricular (pk_modulocurricular, codigo, designacao, fk_distribuicaocurricular, numero, cargahoraria) VALUES (@p0, 'M1', @p1, @p0, 1, 30)", Id, Modulo)
        Executa("INSERT INTO profissional.distribuicaomodulo (pk_distribuicaomodulo, fk_modulocurricular, fk_ofertacurricular, ordem) VALUES (@p0, @p0, @p0, 1)", Id)
        Executa("INSERT INTO professor (pk_professor, nome, nif) VALUES (@p0, @p1, 285000000)", Id, Professor)
        Executa("INSERT INTO profissional.linhamatricula (pk_linhamatricula, fk_matricula, fk_ofertaturno) VALUES (@p0, @p1, @p0)", Id, AlunoNaTurma.Id)
        Executa("INSERT INTO profissional.linhamatriculamodulo (pk_linhamatriculamodulo, fk_linhamatricula, fk_distribuicaomodulo, nota, datanota, equivalencia) VALUES (@p0, @p0, @p0, '14', '2026-10-20', FALSE)", Id)
        Executa("INSERT INTO profissional.professorsumario (pk_professorsumario, datasumario, fk_distribuicaomodulo, fk_ofertaturno, fk_turma, fk_professor, numerotempos, sumario, numerolicao, horainicio, horafim) " &
                "VALUES (@p0, @p2, @p0, @p0, @p1, @p0, 2, 'Sumário H5', 1, '08:30', '10:00')", Id, AlunoNaTurma.Id, #10/14/2026#)
        Executa("INSERT INTO profissional.tipofalta (pk_tipofalta, descricao, abreviatura, justificada) VALUES (@p0, 'Injustificada', 'I', FALSE)", Id)
        Executa("INSERT INTO profissional.linhamatriculafalta (pk_linhamatriculafalta, datafalta, fk_linhamatricula) VALUES (@p0, @p1, @p0)", Id, #10/14/2026#)
        Executa("INSERT INTO profissional.tempotipofalta (pk_tempotipofalta, fk_linhamatriculafalta, fk_professorsumario, fk_tipofalta, tempo, recuperada) VALUES (@p0, @p0, @p0, @p0, 1, FALSE)", Id)
        Executa("INSERT INTO profissional.epocarecuperacao (pk_epocarecuperacao, anolectivo, designacao, activa) VALUES (@p0, @p1, 'Época H5', TRUE)", Id, AlunoNaTurma.Ano)
        Executa("INSERT INTO profissional.provarecuperacao (pk_provarecuperacao, fk_epocarecuperacao, fk_linhamatriculamodulo, fk_professor, nota, data) VALUES (@p0, @p0, @p0, @p0, '12', '2026-11-10')", Id)
        Executa("INSERT INTO profissional.calendarioepocarecuperacao (pk_calendarioepocarecuperacao, fk_epocarecuperacao, fk_disciplina, fk_modulo, dataprova, horaprova, salaprova, fk_professor) " &
                "VALUES (@p0, @p0, @p0, @p0, '2026-11-10', '10:00', 'Sala H5', @p0)", Id)
        _ano = BotoesProfissionalP003bAteP070Tests.CursoNaSessao(AlunoNaTurma.Id, Id, Disciplina)
    End Sub

    ''' <summary>The file's text that the button, made as the start does, prints with its dialog (of the named type) answered.</summary>
    Private Shared Function Imprime(tipo As Type, dialogo As String, Optional preenche As Action(Of Form) = Nothing) As String
        Return Imprime(JanelaPrincipal.NovoBotao(tipo), dialogo, preenche)
    End Function

    Private Shared Function Imprime(botao As IAmReportButton, dialogo As String, Optional preenche As Action(Of Form) = Nothing) As String
        Dim janela = If(dialogo Is Nothing, Nothing, GetType(P051).Assembly.GetType("EnsinoBasico." & dialogo, True))
        Return BotoesProfissionalP002AteP048Tests.Imprime(botao, janela, preenche)
    End Function

    ''' <summary>Chooses the item of each named combo box of the dialog (by index), once the combo has items (they may come in the background).</summary>
    Private Shared Function Escolhe(ParamArray nomesIndices As String()) As Action(Of Form)
        Return Sub(f)
                   For Each ni In nomesIndices
                       Dim partes = ni.Split("="c)
                       Dim combo = Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = partes(0))
                       Aguarda(5, Function() combo.Items.Count > 0)
                       If partes.Length > 1 Then combo.SelectedIndex = CInt(partes(1))
                   Next
               End Sub
    End Function

    ''' <summary>The class's Monday lesson of its timetable, given by the test's teacher.</summary>
    Private Shared Sub Horario()
        Executa("INSERT INTO professor (pk_professor, nome) VALUES (@p0, @p1) ON CONFLICT DO NOTHING", Id, Professor)
        Executa("INSERT INTO profissional.horario (pk_horario, fk_turma, fk_professor, dia, horainicio, horatermo, disciplina) VALUES (@p0, @p1, @p0, 1, '08:30', '09:20', 'Horta Docente Teste')", Id, AlunoNaTurma.Id)
    End Sub

    ''' <summary>Ticks the named check boxes of the dialog.</summary>
    Private Shared Function Marca(ParamArray nomes As String()) As Action(Of Form)
        Return Sub(f) Descendentes(f).OfType(Of CheckBox)().Where(Function(c) nomes.Contains(c.Name)).ToList().ForEach(Sub(c) c.Checked = True)
    End Function

    ''' <summary>A company and the student's work placement (FCT) in it, with its monitor.</summary>
    Private Shared Sub Estagio()
        Executa("INSERT INTO profissional.empresa (pk_empresa, nome, designacaosocial, nif, morada) VALUES (@p0, @p1, @p1, '500100200', 'Rua do Teste')", Id, Empresa)
        Executa("INSERT INTO profissional.matriculaalunofct (pk_matriculaalunofct, fk_aluno, fk_turma) VALUES (@p0, @p1, @p1)", Id, AlunoNaTurma.Id)
        Executa("INSERT INTO profissional.alunofctestagio (pk_alunofctestagio, fk_matriculaalunofct, fk_empresa, monitor, datainicio, datafim) VALUES (@p0, @p0, @p0, 'Monitor Teste', '2026-10-01', '2026-12-01')", Id)
    End Sub

    ''' <summary>The student's identification sheet (P072 and P072b, its PDF format ticked) and enrolment certificate (P078) need only the fixture's class.</summary>
    <Theory>
    <InlineData(GetType(P072), "JEscolhePreImpressaoOpcoes", Nothing)>
    <InlineData(GetType(P072b), "JEscolherTipoRelatorioProfissional", "CkbPDF")>
    <InlineData(GetType(P078), "JEscolherDadosP078_2", Nothing)>
    Public Sub Ficha_do_aluno_imprime_o_aluno(tipo As Type, dialogo As String, formato As String)
        Assert.Contains(AlunoNaTurma.Nome, Imprime(tipo, dialogo, Marca(formato)))
    End Sub

    ''' <summary>The placement lists of the class (P055, P055b) and of the companies (P054, its PDF format ticked) show the student placed.</summary>
    <Theory>
    <InlineData(GetType(P055), "JEscolhePreImpressaoOpcoes", Nothing)>
    <InlineData(GetType(P055b), "JEscolhePreImpressaoOpcoes", Nothing)>
    <InlineData(GetType(P054), "JEscolherTipoRelatorioProfissional", "CkbPDF")>
    Public Sub Lista_de_estagios_imprime_o_aluno_e_a_empresa(tipo As Type, dialogo As String, formato As String)
        Estagio()
        Dim texto = Imprime(tipo, dialogo, Marca(formato))
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains(Empresa, texto)
    End Sub

    <Fact>
    Public Sub P057_imprime_a_ficha_de_todas_as_empresas()
        Estagio()
        Assert.Contains(Empresa, Imprime(GetType(P057), "JEscolherAluno_Todos_SeleccionadoProfissional", Marca("CkbTodosAlunos")))
    End Sub

    <Fact>
    Public Sub P058_imprime_o_protocolo_da_empresa_selecionada()
        Estagio()
        Executa("INSERT INTO profissional.protocoloempresa (pk_protocoloempresa, fk_empresa, contrato) VALUES (@p0, @p0, 'Contrato Quitéria')", Id)
        Executa("INSERT INTO profissional.protocoloempresaclausula (pk_protocoloempresaclausula, fk_protocoloempresa, ordem, clausula, titulo) VALUES (@p0, @p0, 1, 'Cláusula 1ª', 'Objeto Teste')", Id)
        SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_EmpresaSeleccionada = Id
        Dim texto = Imprime(GetType(P058), "JEscolherDadosP058")
        Assert.Contains(Empresa, texto)
        Assert.Contains("Objeto Teste", texto)
    End Sub

    ''' <summary>The school's FCT and PAP regulations print their clauses.</summary>
    <Theory>
    <InlineData(GetType(P058b), "FCT")>
    <InlineData(GetType(P058c), "PAP")>
    Public Sub Regulamento_imprime_as_clausulas_da_escola(tipo As Type, regulamento As String)
        Executa("INSERT INTO profissional.regulamentoescola (pk_regulamentoescola, tipo, ordem, clausula, titulo, descricao) VALUES (@p0, @p1, 1, 'Artigo 1º', 'Âmbito Teste', 'Texto do regulamento Quitéria')", Id, regulamento)
        Assert.Contains("Texto do regulamento Quitéria", Imprime(tipo, "JEscolhePreImpressaoOpcoes"))
    End Sub

    ''' <summary>The student chosen on the placement screen gets the data update request; the sheets are made in the background (StartAsyncTask).</summary>
    <Fact>
    Public Sub P056a_imprime_o_pedido_do_aluno_escolhido()
        SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_Aluno_FK_TurmaFCTEmpresas = New Dictionary(Of Integer, Integer) From {{AlunoNaTurma.Id, AlunoNaTurma.Id}}
        Assert.Contains(AlunoNaTurma.Nome, Imprime(GetType(P056a), "JEscolherDadosP056", Marca("CkbAlunoSeleccionado")))
    End Sub

    ''' <summary>The class's characterization lists its students, under the school's logo (on the right) as the program loads it.</summary>
    <Fact>
    Public Sub CT2_profissional_imprime_os_alunos_da_turma()
        Assert.Contains(AlunoNaTurma.Nome, Imprime(GetType(CT2_profissional), "JEscolhePreImpressaoOpcoes"))
    End Sub

    ''' <summary>With the class's course, grades and absences: the absence map (all absences), the school record (P078c) and the make-up exam enrolment (all students).</summary>
    <Theory>
    <InlineData(GetType(P052), "JEscolherTipoFaltas", "CkbTodas")>
    <InlineData(GetType(P078c), "JEscolherDadosP078c", Nothing)>
    <InlineData(GetType(P082xls), "JEscolherDadosP082", "CkbTodosAlunos")>
    Public Sub Curso_da_turma_imprime_o_aluno(tipo As Type, dialogo As String, escolha As String)
        Curso()
        Assert.Contains(AlunoNaTurma.Nome, Imprime(tipo, dialogo, Marca(escolha)))
    End Sub

    ''' <summary>The school record (P078c) of a student whose course average under decree-law 139 is set shows it, by extenso, in the final classification.</summary>
    <Fact>
    Public Sub P078c_imprime_a_media_do_curso_do_DL139()
        Curso()
        Executa("INSERT INTO profissional.habilitacao (pk_habilitacao, fk_matricula, mediacurso, mediacurso_declei139) VALUES (@p0, @p1, 15, 16)", Id, AlunoNaTurma.Id)
        Assert.Contains("dezasseis", Imprime(GetType(P078c), "JEscolherDadosP078c"))
    End Sub

    ''' <summary>The class's synthesis sheets of the 1st term, all students, show the module's grade.</summary>
    <Theory>
    <InlineData(GetType(P051))>
    <InlineData(GetType(P051b))>
    <InlineData(GetType(P051c))>
    Public Sub Sintese_do_periodo_imprime_o_modulo_do_aluno(tipo As Type)
        Curso()
        Dim texto = Imprime(tipo, "JEscolherDadosSinteses", Sub(f)
                                                                 Descendentes(f).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbt1P").Checked = True
                                                                 Marca("chkTodos")(f)
                                                             End Sub)
        Assert.Contains("M1 - " & Modulo & " 14", texto)
    End Sub

    <Fact>
    Public Sub P077_imprime_as_disciplinas_do_horario_da_turma()
        Curso()
        Assert.Contains(Disciplina, Imprime(GetType(P077), "JEscolherTipoRelatorioProfissional", Marca("CkbPDF")))
    End Sub

    ''' <summary>The make-up exam results of the module chosen on the exams screen, for the class chosen in the dialog.</summary>
    <Fact>
    Public Sub P074_imprime_o_resultado_da_prova_de_recuperacao()
        Curso()
        With SessionHelper.GetFromSession().ReportProfissional
            .Reporting_FK_Disciplina_EpocaRecuperacao = New List(Of Integer) From {Id}
            .Reporting_FK_Modulo_EpocaRecuperacao = Id
        End With
        Dim texto = Imprime(GetType(P074), "JEscolherModulos_PorTurma", Sub(f) Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = "cmbTurma").SelectedIndex = 0)
        Assert.Contains(AlunoNaTurma.Nome & " 12 (doze) Aprovado", texto)
    End Sub

    ''' <summary>The module's assessment sheet (its grades read in the background when the module is chosen) shows the student's grade.</summary>
    <Fact>
    Public Sub P075_imprime_a_pauta_do_modulo_escolhido()
        Curso()
        Dim texto = Imprime(GetType(P075), "JEscolherModuloData", Escolhe("cmbDisciplinas=0", "cmbModulos=0", "cmbDatas"))
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("M1 - " & Modulo, texto)
    End Sub

    ''' <summary>The interim synthesis of the assessment moment chosen on the screen, all students.</summary>
    <Fact>
    Public Sub P051I_imprime_a_sintese_do_momento_intercalar()
        Curso()
        Dim momento As New InovarServices.DALDTOs.DTOMomentoAvalIntercalar With {._PKMomentoAvaliacao = Id, ._DescricaoMomento = "Intercalar H5", ._DataInicio = #9/14/2026#, ._DataFim = #12/18/2026#, ._MomentoBasePeriodo = 1}
        momento._ListaMomentosAvalParaSelecAluno.Add(momento)
        With SessionHelper.GetFromSession().ReportProfissional
            .Reporting_MomentoAvaliacaoIntercalar = momento
            .Reporting_PK_MomentoAvaliacaoIntercalar = CStr(Id)
        End With
        Dim texto = Imprime(GetType(P051I), "JEscolherDadosSintesesIntercalar", Marca("chkTodos"))
        Assert.Contains("Periodo: Intercalar H5", texto)
        Assert.Contains("M1 - " & Modulo & " 14", texto)
    End Sub

    ''' <summary>
    ''' The class's absences (P071, P071b), the teacher's week (the dialog's default: this week, the Monday lesson with
    ''' its class) and the subject's blank attendance sheet (P065); printed without sending, PDF keeps the file.
    ''' </summary>
    <Theory>
    <InlineData(GetType(P065), "JEscolherDadosP066", "CkbSemRegistos", AlunoNaTurma.Nome)>
    <InlineData(GetType(P071), "JEscolherDadosP071", "cmbPercentagem=0", AlunoNaTurma.Nome)>
    <InlineData(GetType(P071b), "JEscolherDadosP071", "cmbPercentagem=0", AlunoNaTurma.Nome)>
    <InlineData(GetType(P077c), "JEscolherDadosP077c", Nothing, "Horta Docente Teste (TP)")>
    Public Sub Sem_enviar_guarda_o_ficheiro(tipo As Type, dialogo As String, escolha As String, esperado As String)
        Curso()
        Horario()
        SessionHelper.GetFromSession().Report.FK_Professor = Id
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        ' A combo's choice (cmb…) is chosen, any other is ticked.
        Assert.Contains(esperado, Imprime(b, dialogo, If(escolha Is Nothing, Nothing, If(escolha.StartsWith("cmb"), Escolhe(escolha), Marca(escolha)))))
        Assert.NotNull(b.PDF)
    End Sub

    ''' <summary>The timetable of the student ticked in the list holds the class's lesson.</summary>
    <Fact>
    Public Sub P077a_imprime_o_horario_do_aluno_marcado()
        Curso()
        Horario()
        Dim texto = Imprime(GetType(P077a), "JListaAlunosTurmaProfissional", Sub(f) Descendentes(f).OfType(Of DataGridView)().Single(Function(g) g.Name = "DGAlunos").Rows(0).Cells(2).Value = True)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Horta Docente Teste", texto)
    End Sub

    ''' <summary>The make-up exam season's sheets: the roll call of the chosen module (P079), of the day and hour (P079a) and the calendar of every subject (P081).</summary>
    <Theory>
    <InlineData(GetType(P079), "JEscolherDadosP079", "cmbTurma=1", "chkDiscModuloSeleccionado", AlunoNaTurma.Nome)>
    <InlineData(GetType(P079a), "JEscolherDadosP079a", "cmbDia=0,cmbHora=0,cmbDisciplina=0", Nothing, AlunoNaTurma.Nome)>
    <InlineData(GetType(P081), "JEscolherDadosP081", "", "CkTodasAsDisciplinas", "Sensores Quitéria 10-11-2026 10:00 Sala H5")>
    Public Sub Epoca_de_recuperacao_imprime_a_prova(tipo As Type, dialogo As String, combos As String, escolha As String, esperado As String)
        Curso()
        With SessionHelper.GetFromSession().ReportProfissional
            .Reporting_FK_Disciplina_EpocaRecuperacao = New List(Of Integer) From {Id}
            .Reporting_FK_Modulo_EpocaRecuperacao = Id
        End With
        Dim texto = Imprime(tipo, dialogo, Sub(f)
                                               Escolhe(combos.Split({","c}, StringSplitOptions.RemoveEmptyEntries))(f)
                                               Marca(escolha)(f)
                                           End Sub)
        Assert.Contains(esperado, texto)
    End Sub

    ''' <summary>What each button checks before its dialog: the session's term dates, assessment moment, exam subjects, placement student, company.</summary>
    <Theory>
    <InlineData(GetType(P051), "Não foi definido o início/termo dos períodos da turma.")>
    <InlineData(GetType(P051b), "Não foi definido o início/termo dos períodos da turma.")>
    <InlineData(GetType(P051c), "Não foi definido o início/termo dos períodos da turma.")>
    <InlineData(GetType(P052), "Não foi definido o início/termo dos períodos para o ano letivo atual.")>
    <InlineData(GetType(P051I), "Não indicou o momento de avaliação")>
    Public Sub Botao_sem_o_que_a_sessao_escolhe_avisa(tipo As Type, aviso As String)
        With SessionHelper.GetFromSession().AnoLectivoProfissional
            _ano = {.AnoLectivoTexto, .AnoLectivoInicio1Periodo, .AnoLectivoFim1Periodo, .AnoLectivoInicio2Periodo, .AnoLectivoFim2Periodo, .AnoLectivoInicio3Periodo, .AnoLectivoFim3Periodo}
            .AnoLectivoInicio1Periodo = Nothing : .AnoLectivoFim1Periodo = Nothing
            .AnoLectivoInicio2Periodo = Nothing : .AnoLectivoFim2Periodo = Nothing
            .AnoLectivoInicio3Periodo = Nothing : .AnoLectivoFim3Periodo = Nothing
        End With
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        Assert.Equal(aviso, AvisoDe(Sub() b.Print(False)))
    End Sub

    <Fact>
    Public Sub P074_sem_disciplina_da_epoca_escolhida_avisa()
        SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao = New List(Of Integer)
        Dim b = JanelaPrincipal.NovoBotao(GetType(P074))
        Assert.Equal("Não indicou a disciplina.", AvisoDe(Sub() b.Print(False)))
    End Sub

    ''' <summary>The dialog answered without the rows or choices the report needs: a warning, no file.</summary>
    <Theory>
    <InlineData(GetType(P055), "JEscolhePreImpressaoOpcoes", Nothing, "Não existem dados para imprimir.")>
    <InlineData(GetType(P058b), "JEscolhePreImpressaoOpcoes", Nothing, "Não existem dados para Imprimir.")>
    <InlineData(GetType(P056a), "JEscolherDadosP056", "CkbAlunoSeleccionado", "Não selecionou o aluno que pretende imprimir.")>
    <InlineData(GetType(P058), "JEscolherDadosP058", Nothing, "Não selecionou a Empresa.")>
    <InlineData(GetType(P071b), "JEscolherDadosP071", Nothing, "Não indicou a Percentagem.")>
    <InlineData(GetType(P079a), "JEscolherDadosP079a", Nothing, "Não indicou o dia")>
    <InlineData(GetType(P081), "JEscolherDadosP081", Nothing, "Não indicou a disciplina que pretende imprimir.")>
    <InlineData(GetType(P077a), "JListaAlunosTurmaProfissional", Nothing, "Não existem alunos para imprimir")>
    Public Sub Dialogo_sem_dados_ou_escolha_avisa(tipo As Type, dialogo As String, escolha As String, aviso As String)
        BotoesProfissionalP002AteP048Tests.Espera = 3
        Try
            Imprime(tipo, dialogo, Marca(escolha))
            Assert.Fail("printed")
        Catch ex As Xunit.Sdk.TrueException
            Assert.Contains("MyOwnMessageBox: " & aviso, ex.Message)
        Finally
            BotoesProfissionalP002AteP048Tests.Espera = 30
        End Try
    End Sub

End Class
