Imports System.Windows.Forms
Imports InovarMais.Core.Bus
Imports InovarServices.EnsinoBasico

''' <summary>
''' The report buttons EB063 to EB163a (and the Telerik versions of EB012 and EB015): each prints, through its own options dialog (saved as it opens unless the test answers
''' it) and its own task, a file that holds the rows the test inserted for the student of AlunoNaTurma.
''' </summary>
Public Class BotoesEB063AteEB163Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    ''' <summary>
    ''' DELETE commands queued by Linha and the setup helpers. Dispose runs them newest first, so a
    ''' row goes before the rows it points to: ofertacurricular, then matrizcurricular, then
    ''' disciplina.
    ''' </summary>
    Private ReadOnly _limpeza As New List(Of String)
    ''' <summary>
    ''' Undo steps for session and ReportingHelper values that a test changed. They run in the order
    ''' they were added, after the database rows are gone and before the fixture is disposed.
    ''' </summary>
    Private ReadOnly _limpezaSessao As New List(Of Action)

    ''' <summary>
    ''' The session year's bounds as they were before AnoDoSessao. They stay Date.MinValue when it
    ''' was never called, and Dispose uses that to skip the restore.
    ''' </summary>
    Private _inicio, _fim As Date

    ''' <summary>The session's school year runs from 15 Sep 2026 to 30 Jun 2027 (the dialogs' dates must fall in it); put back when the test ends.</summary>
    Private Sub AnoDoSessao()
        Dim ano = SessionHelper.GetFromSession().AnoLectivo
        ' The old bounds are read before the new ones are written. The dialogs' date pickers must
        ' fall between 15 Sep 2026 and 30 Jun 2027.
        _inicio = ano.Inicio1PGlobal : _fim = ano.Fim3PGlobal
        ano.Inicio1PGlobal = New Date(2026, 9, 15)
        ano.Fim3PGlobal = New Date(2027, 6, 30)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Date.MinValue is the field's default, so this is true only in a test that called
        ' AnoDoSessao.
        If _inicio <> Date.MinValue Then
            SessionHelper.GetFromSession().AnoLectivo.Inicio1PGlobal = _inicio
            SessionHelper.GetFromSession().AnoLectivo.Fim3PGlobal = _fim
        End If
        ' Enumerable.Reverse yields a reversed sequence and leaves _limpeza unchanged. Newest
        ' first means the links made last (ofertacurricular, equipapedagogicaatasficheiro) are
        ' deleted before the rows they refer to.
        For Each comando In Enumerable.Reverse(_limpeza)
            Executa(comando)
        Next
        ' Session undo comes after the database cleanup and before _turma.Dispose, so the fixture
        ' sees the session as it left it.
        _limpezaSessao.ForEach(Sub(a) a())
        ' Disposed last, once no row added by this test still refers to the fixture's student or
        ' class.
        _turma.Dispose()
    End Sub

    ''' <summary>Inserts a row; it goes again, by the key column and value given, when the test ends.</summary>
    Private Sub Linha(tabela As String, chave As String, colunas As String, ParamArray valores As Object())
        ' Any leftover row with the same key is deleted first, so a run that ended without cleanup
        ' does not make the insert fail on the key. values(0) is written into the SQL text, so it
        ' must be the key value.
        Executa($"DELETE FROM {tabela} WHERE {chave} = {valores(0)}")
        ' One placeholder per value, key first. Example: Linha("matrizcurricular",
        ' "pk_matrizcurricular", "fk_disciplina", 93001, 93001) runs INSERT INTO matrizcurricular
        ' (pk_matrizcurricular, fk_disciplina) VALUES (@p0, @p1) with @p0 = @p1 = 93001.
        Executa($"INSERT INTO {tabela} ({chave}, {colunas}) VALUES ({String.Join(", ", valores.Select(Function(v, i) "@p" & i))})", valores)
        _limpeza.Add($"DELETE FROM {tabela} WHERE {chave} = {valores(0)}")
    End Sub

    ''' <summary>A subject offered to the class (disciplina, matrizcurricular, ofertacurricular 93001).</summary>
    Private Sub DisciplinaDaTurma(nome As String)
        ' Inserted in dependency order: the subject, then the curriculum row naming it, then the
        ' offer linking that row to the fixture's class. All three are keyed 93001, and the
        ' reversed cleanup removes them offer first.
        Linha("disciplina", "pk_disciplina", "nomeextenso, nomereduzido", 93001, nome, "T3D")
        Linha("matrizcurricular", "pk_matrizcurricular", "fk_disciplina", 93001, 93001)
        Linha("ofertacurricular", "pk_ofertacurricular", "fk_matrizcurricular, fk_turma", 93001, 93001, AlunoNaTurma.Id)
    End Sub

    ''' <summary>
    ''' The text of the file the button prints without sending. The options dialog goes to the handler (by default
    ''' it is saved as it opens); the task's follow-up, posted to the window loop, is awaited. Any other window that
    ''' opens meanwhile (a warning, an error) is closed and its text fails the test.
    ''' </summary>
    Public Shared Function Texto(botao As IAmReportButton, Optional trata As Action(Of Form) = Nothing, Optional dialogo As Type = Nothing) As String
        ' Registered on the shared MessageBus, it receives the file the button hands to the bus.
        ' Ficheiro stays Nothing until then, and the wait below tests exactly that.
        Dim impresso As New Impresso()
        Dim outras As New List(Of String)
        MessageBus.Instance.Register(impresso)
        Try
            ' The dialog handled is the type given, else JEscolhePreImpressaoOpcoes. Its handler
            ' is the test's own or Grava. AoAbrir gets the click itself, so the handler can be in
            ' place for that dialog when Print opens it.
            AoAbrir(Function(f) If(dialogo, GetType(JEscolhePreImpressaoOpcoes)).IsInstanceOfType(f), If(trata, AddressOf Grava), Sub() botao.Print(False))
            Dim relogio = Stopwatch.StartNew()
            ' Polls for at most 30 seconds and stops as soon as the file has arrived.
            While impresso.Ficheiro Is Nothing AndAlso relogio.Elapsed.TotalSeconds < 30
                ' Any visible form still open here is one the handler did not take. Its title and
                ' text-box text are recorded and it is closed, so a warning box does not block the
                ' wait, and the record becomes the failure message.
                For Each janela In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                    outras.Add(janela.Text & ": " & String.Join(" ", Descendentes(janela).OfType(Of TextBox)().Select(Function(t) t.Text)))
                    janela.Close()
                Next
                ' DoEvents lets the window loop run the follow-up the report's task posted. Each
                ' pass then sleeps 10 ms, so the loop does not spin.
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            End While
        Finally
            ' In Finally, so a failed or thrown test does not leave this receiver on the shared
            ' bus for the next test.
            MessageBus.Instance.Unregister(impresso)
        End Try
        ' Fails with every closed window's text joined by " | ". An empty list means nothing
        ' opened and no file came within 30 seconds.
        Assert.True(impresso.Ficheiro IsNot Nothing, "Sem ficheiro. " & String.Join(" | ", outras))
        ' A PDF has its text extracted. Any other extension is decoded as UTF-8.
        Return If(impresso.Extensao = ".pdf", Impresso.TextoDoPdf(impresso.Ficheiro), Text.Encoding.UTF8.GetString(impresso.Ficheiro))
    End Function

    ''' <summary>Saves the options dialog as it opened.</summary>
    Public Shared Sub Grava(dialogo As Form)
        ' Single throws unless the dialog holds exactly one button named btnSave, which fails the
        ' test.
        Descendentes(dialogo).OfType(Of Button)().Single(Function(b) b.Name = "btnSave").PerformClick()
    End Sub

    ''' <summary>The class's terms of 2026/27 in its extra data, read afresh by the session (and forgotten by it when the test ends).</summary>
    Private Sub PeriodosDaTurma()
        ' The class's existing extra data is deleted first, so the Set below starts with no row
        ' for the class.
        Executa("DELETE FROM dadosextraturma WHERE fk_turma = @p0", AlunoNaTurma.Id)
        ' The terms run 15 Sep to 18 Dec 2026, 4 Jan to 26 Mar 2027 and 12 Apr to 30 Jun 2027. The
        ' first start and the last end equal the bounds AnoDoSessao sets.
        Call New InovarServices.DadosExtraTurmaService().Set(AlunoNaTurma.Id, New InovarDal.DataStructRegular.ConfigTurmaAvaliacao With {
            .Inicio1P = New Date(2026, 9, 15), .Fim1P = New Date(2026, 12, 18), .Inicio2P = New Date(2027, 1, 4),
            .Fim2P = New Date(2027, 3, 26), .Inicio3P = New Date(2027, 4, 12), .Fim3P = New Date(2027, 6, 30)})
        ' Dropping the class from ConfigTurmaGlobal makes the session read the new terms afresh.
        ' The same removal is queued for the end, so the test's terms do not outlive it.
        SessionHelper.GetFromSession().ConfigTurmaGlobal.Remove(AlunoNaTurma.Id)
        _limpeza.Add($"DELETE FROM dadosextraturma WHERE fk_turma = {AlunoNaTurma.Id}")
        _limpezaSessao.Add(Sub() SessionHelper.GetFromSession().ConfigTurmaGlobal.Remove(AlunoNaTurma.Id))
    End Sub

    ''' <summary>The button made as the start makes it (parameterless or all-optional constructor, else the Boolean one with False).</summary>
    Public Shared Function Novo(botao As Type) As IAmReportButton
        ' Picks the first constructor whose parameters are all optional. A parameterless one
        ' qualifies too, since All is true for an empty list.
        Dim opcional = botao.GetConstructors().FirstOrDefault(Function(c) c.GetParameters().All(Function(p) p.IsOptional))
        ' Invoked with each parameter's declared default value.
        If opcional IsNot Nothing Then Return CType(opcional.Invoke(opcional.GetParameters().Select(Function(p) p.DefaultValue).ToArray()), IAmReportButton)
        ' Otherwise the constructor taking one Boolean is called with False. A type with neither
        ' kind makes Activator throw.
        Return CType(Activator.CreateInstance(botao, New Object() {False}), IAmReportButton)
    End Function

    <Theory>
    <InlineData(GetType(EB012_Telerik))>
    <InlineData(GetType(EB012a))>
    <InlineData(GetType(EB012a_Telerik))>
    <InlineData(GetType(EB015_Telerik))>
    Public Sub Registo_biografico_imprime_o_aluno_com_as_disciplinas_da_turma(botao As Type)
        DisciplinaDaTurma("Matemática T3")
        ' The class is set to the 2nd-cycle level for these records.
        Executa("UPDATE turma SET fk_nivelensino = @p0 WHERE pk_turma = @p1", CInt(NivelEnsino._2CICLO), AlunoNaTurma.Id)

        ' The levels are ticked all at once where the dialog asks for one (EB012a); none ticked means all elsewhere.
        Dim texto = BotoesEB063AteEB163Tests.Texto(Novo(botao),
                                         Sub(f)
                                             ' Only dialogs holding a
                                             ' PreImpressao_NivelEnsinoEB012 panel are changed.
                                             ' Single needs exactly one check box in each such
                                             ' panel.
                                             For Each painel In Descendentes(f).OfType(Of PreImpressao_NivelEnsinoEB012)()
                                                 Descendentes(painel).OfType(Of CheckBox)().Single().Checked = True
                                             Next
                                             ' A handler given to Texto replaces the default save,
                                             ' so it must click btnSave itself after its changes.
                                             Grava(f)
                                         End Sub)

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Matemática T3", texto)
    End Sub

    <Theory>
    <InlineData(GetType(EB063))>
    <InlineData(GetType(EB104))>
    <InlineData(GetType(EB139))>
    Public Sub Botao_imprime_o_aluno_da_turma(botao As Type)
        ' No handler is given, so each options dialog is saved as it opened.
        Assert.Contains(AlunoNaTurma.Nome, BotoesEB063AteEB163Tests.Texto(Novo(botao)))
    End Sub

    ''' <summary>After another class is chosen the student stays selected with no current enrolment (as the start leaves it); EB063 prints the level of the student's own enrolment.</summary>
    <Fact>
    Public Sub EB063_sem_matricula_atual_imprime_o_nivel_da_matricula_do_aluno()
        ' The class is moved to another year (fk_ano 5). With FK_Aluno and FK_Matricula cleared,
        ' "1.º Ciclo" has to come from the student's own enrolment and not from the class.
        Executa("UPDATE turma SET fk_ano = 5 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        SessionHelper.GetFromSession().Report.FK_Aluno = 0
        SessionHelper.GetFromSession().Report.FK_Matricula = 0
        Assert.Contains("1.º Ciclo", BotoesEB063AteEB163Tests.Texto(New EB063()))
    End Sub

    <Fact>
    Public Sub EB106_imprime_o_aluno_da_turma_fora_da_escolaridade_obrigatoria()
        ' The expected text gives the same birth date as day-month-year: 2000-03-01 prints as
        ' 01-03-2000.
        Executa("UPDATE identaluno SET nascimento = '2000-03-01' WHERE pk_identaluno = @p0", AlunoNaTurma.Id)

        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB106())

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("01-03-2000", texto)
    End Sub

    <Fact>
    Public Sub EB106_imprime_a_turma_escolhida_so_na_selecao_de_turmas()
        Executa("UPDATE identaluno SET nascimento = '2000-03-01' WHERE pk_identaluno = @p0", AlunoNaTurma.Id)
        SessionHelper.GetFromSession().Report.FK_Turma = 0
        ' The undo puts back the fixture's class, whose id is AlunoNaTurma.Id here as in the other
        ' class keys of this file.
        _limpezaSessao.Add(Sub() SessionHelper.GetFromSession().Report.FK_Turma = AlunoNaTurma.Id)

        Assert.Contains(AlunoNaTurma.Nome, BotoesEB063AteEB163Tests.Texto(New EB106()))
    End Sub

    <Fact>
    Public Sub EB064_imprime_as_faltas_do_aluno_por_disciplina_ate_a_data()
        AnoDoSessao()
        DisciplinaDaTurma("Matemática T3")
        ' Three lessons missed on 5 Oct 2026 in subject 93001, a date inside the year AnoDoSessao
        ' sets.
        Linha("faltaaluno", "pk_faltaaluno", "fk_matricula, fk_disciplina, data, tempos, justificada", 93001, AlunoNaTurma.Id, 93001, New Date(2026, 10, 5), 3, False)

        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB064())

        Assert.Contains("Matemática T3", texto)
    End Sub

    <Fact>
    Public Sub EB067_imprime_o_horario_da_turma_com_as_disciplinas()
        AnoDoSessao()
        DisciplinaDaTurma("Matemática T3")

        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB067())

        Assert.Contains("Matemática T3", texto)
    End Sub

    ''' <summary>A meeting of the class's council (acta 93001) with one point on its agenda, chosen as the minutes screen does.</summary>
    Private Sub Acta()
        ' The rows form a chain: the meeting, its link to the class, the agenda point ("Ponto T3",
        ' number 1), then the link from the meeting to that point. All are keyed 93001.
        Linha("equipapedagogicaactas", "pk_equipapedagogicaactas", "data, hora, numeroata, acta", 93001, New Date(2026, 10, 20), "14:30", "7", "Assuntos T3")
        Linha("equipapedagogicaactasturma", "pk_equipapedagogicaactasturma", "fk_equipapedagogicaactas, fk_turma", 93001, 93001, AlunoNaTurma.Id)
        Linha("ficheirosequipapedagogicaacta", "pk_ficheirosequipapedagogicaacta", "pk_ficheirosequipapedagogicaactas, descricao, numero", 93001, 93001, "Ponto T3", 1)
        Linha("equipapedagogicaatasficheiro", "pk_equipapedagogicaatasficheiro", "fk_equipapedagogicaata, fk_ficheirosequipapedagogicaactas", 93001, 93001, 93001)
        ' Chosen as the minutes screen would choose it. The queued undo sets it back to 0.
        ReportingHelper.PK_EquipaPedagogicaActa = 93001
        _limpezaSessao.Add(Sub() ReportingHelper.PK_EquipaPedagogicaActa = 0)
    End Sub

    <Fact>
    Public Sub EB109_imprime_a_convocatoria_com_a_ordem_de_trabalhos()
        Acta()
        Assert.Contains("Ponto T3", BotoesEB063AteEB163Tests.Texto(New EB109()))
    End Sub

    <Fact>
    Public Sub EB111_T_imprime_a_ata_com_a_ordem_de_trabalhos()
        Acta()
        PeriodosDaTurma()
        ' EB111_T opens JEscolhe_SeparaActaReuniao rather than the usual options dialog. That type
        ' is passed so that dialog is the one saved by Grava.
        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB111_T(), AddressOf Grava, GetType(JEscolhe_SeparaActaReuniao))
        Assert.Contains("Ponto T3", texto)
        Assert.Contains("Turma: TT", texto)
    End Sub

    <Theory>
    <InlineData(GetType(EB109), "Não seleccionou a convocatória.")>
    <InlineData(GetType(EB111_T), "Não selecionou a convocatória.")>
    Public Sub Sem_convocatoria_escolhida_avisa(botao As Type, aviso As String)
        ' Equal, not Contains, so the whole warning must match. The two buttons spell
        ' "seleccionou" and "selecionou" differently.
        Assert.Equal(aviso, AvisoDe(Sub() Novo(botao).Print(False)))
    End Sub

    <Fact>
    Public Sub EB123_imprime_a_proposta_de_apoio_do_aluno_escolhido()
        Linha("fichaapoio", "pk_fichaapoio", "dificuldades, data", 93001, "Dificuldades T3", New Date(2026, 10, 1))
        ' The student chosen for support reports. id_Turma uses AlunoNaTurma.Id, the key this file
        ' uses for the fixture's class. It is reset to Nothing at the end.
        ReportingHelper.AlunosSeleccionadoRelatoriosApoio = New InovarServices.DALDTOs.DtoApoiosImpressoes With {
            .pk_FichaApoio = 93001, .idAluno = AlunoNaTurma.Id, .nomeAluno = AlunoNaTurma.Nome, .id_Turma = AlunoNaTurma.Id, .turma = "TT"}
        _limpezaSessao.Add(Sub() ReportingHelper.AlunosSeleccionadoRelatoriosApoio = Nothing)

        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB123())

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Dificuldades T3", texto)
    End Sub

    <Theory>
    <InlineData(GetType(EB113))>
    <InlineData(GetType(EB113P))>
    Public Sub Registo_de_comportamentos_imprime_o_do_aluno_entre_as_datas(botao As Type)
        AnoDoSessao()
        ' Behaviour dated 1 Oct 2026 with grade 1, inside the session year, for both the enrolment
        ' and the class of the fixture.
        Linha("comportamento", "pk_comportamento", "fk_matricula, fk_turma, data, grau, descricao", 93001, AlunoNaTurma.Id, AlunoNaTurma.Id, New Date(2026, 10, 1), 1, "Comportamento T3")

        Dim texto = BotoesEB063AteEB163Tests.Texto(Novo(botao))

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Comportamento T3", texto)
    End Sub

    ''' <summary>Teacher 93001 with one weekly time on the weekday given: a lesson of the class (subject 93001) or, with a post, that non-teaching activity.</summary>
    Private Sub HorarioDoProfessor(dia As Integer, Optional cargo As String = Nothing)
        ' Every test using this helper also gets the session year's bounds set, and restored by
        ' Dispose.
        AnoDoSessao()
        Linha("professor", "pk_professor", "nome, activo", 93001, "Professora T3", True)
        If cargo Is Nothing Then
            DisciplinaDaTurma("Matemática T3")
            ' The date is 4 Oct 2026, a Sunday, plus dia days. So dia 1 gives Monday 5 Oct and dia
            ' 7 gives Sunday 11 Oct, matching the 1-7 numbering of DiaDeHoje.
            Linha("horario", "pk_horario", "dia, fk_disciplina, fk_turma, fk_professor, horainicio, horatermo", 93001, New Date(2026, 10, 4).AddDays(dia), 93001, AlunoNaTurma.Id, 93001, "10:00", "10:50")
        Else
            Linha("actividadenaolectiva", "pk_actividadenaolectiva", "descricao", 93001, cargo)
            ' The activity row takes the place of subject and class, so this time has no fk_turma
            ' and no fk_disciplina.
            Linha("horario", "pk_horario", "dia, fk_actividadenaolectiva, fk_professor, horainicio, horatermo", 93001, New Date(2026, 10, 4).AddDays(dia), 93001, 93001, "10:00", "10:50")
        End If
    End Sub

    Private Shared Function DiaDeHoje() As Integer
        ' DayOfWeek numbers Monday to Saturday 1 to 6 and Sunday 0, which becomes 7. A run on a
        ' Wednesday gives 3, so HorarioDoProfessor dates the time 7 Oct 2026, also a Wednesday.
        Return If(Today.DayOfWeek = DayOfWeek.Sunday, 7, CInt(Today.DayOfWeek))
    End Function

    <Theory>
    <InlineData(GetType(EB114))>
    <InlineData(GetType(EB144))>
    Public Sub Aulas_sem_sumario_imprime_as_do_professor_entre_as_datas(botao As Type)
        HorarioDoProfessor(1)

        Dim texto = BotoesEB063AteEB163Tests.Texto(Novo(botao))

        Assert.Contains("Professora T3", texto)
    End Sub

    <Theory>
    <InlineData(GetType(EB116))>
    <InlineData(GetType(EB117))>
    Public Sub Atividades_sem_sumario_imprime_as_do_professor(botao As Type)
        ' The time is placed on today's weekday, the case these two reports print.
        HorarioDoProfessor(DiaDeHoje(), "Cargo T3")

        Dim texto = BotoesEB063AteEB163Tests.Texto(Novo(botao))

        Assert.Contains("Professora T3", texto)
        Assert.Contains("Cargo T3", texto)
    End Sub

    <Fact>
    Public Sub EB118_imprime_as_atividades_sem_sumario_do_professor_escolhido()
        HorarioDoProfessor(DiaDeHoje(), "Cargo T3")
        Dim report = SessionHelper.GetFromSession().Report
        report.FK_Professor = 93001
        report.Nome_Professor = "Professora T3"
        ' The undo acts on the report object read above. It removes 93001 from its Professores and
        ' clears the chosen teacher.
        _limpezaSessao.Add(Sub()
                               report.Professores.Remove(93001)
                               report.FK_Professor = 0
                               report.Nome_Professor = Nothing
                           End Sub)

        Assert.Contains("Cargo T3", BotoesEB063AteEB163Tests.Texto(New EB118()))
    End Sub

    ''' <summary>A support lesson of teacher 93001 in the school year with the student of the class.</summary>
    Private Sub Apoio()
        Linha("professor", "pk_professor", "nome, activo", 93001, "Professora T3", True)
        Linha("disciplina", "pk_disciplina", "nomeextenso, nomereduzido", 93001, "Matemática T3", "T3D")
        Linha("apoioindividual", "pk_apoioindividual", "fk_professor, anolectivo, fk_disciplina, grupo", 93001, 93001, AlunoNaTurma.Ano, 93001, "Grupo T3")
        ' The student attends the support group from 1 Oct to 1 Dec 2026, with 4 lessons given.
        Linha("apoioindividualaluno", "pk_apoioindividualaluno", "fk_apoioindividual, fk_matricula, datainicio, datatermo, temposdados", 93001, 93001, AlunoNaTurma.Id, New Date(2026, 10, 1), New Date(2026, 12, 1), 4)
    End Sub

    <Fact>
    Public Sub EB124_imprime_os_apoios_do_professor_escolhido()
        Apoio()
        ' The teacher chosen in the session, reset to 0 when the test ends.
        SessionHelper.GetFromSession().Report.FK_Professor = 93001
        _limpezaSessao.Add(Sub() SessionHelper.GetFromSession().Report.FK_Professor = 0)

        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB124())

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Grupo T3", texto)
    End Sub

    <Fact>
    Public Sub EB125_imprime_os_apoios_dos_alunos_da_turma()
        Apoio()

        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB125())

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Grupo T3", texto)
    End Sub

    <Fact>
    Public Sub EB133_imprime_a_pauta_final_da_turma_com_o_resultado_do_aluno()
        Executa("UPDATE matricula SET transitaextenso = 'Transitou T3' WHERE pk_matricula = @p0", AlunoNaTurma.Id)

        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB133())

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Transitou T3", texto)
    End Sub

    ''' <summary>Chooses the 1st term in the dialog's term panel and saves it.</summary>
    Public Shared Sub PrimeiroPeriodo(dialogo As Form)
        ' Where rather than Single, so a dialog without a term panel is still saved unchanged.
        For Each r In Descendentes(dialogo).OfType(Of RadioButton)().Where(Function(x) x.Name = "rbt1Periodo")
            r.Checked = True
        Next
        Grava(dialogo)
    End Sub

    <Theory>
    <InlineData(GetType(EB152))>
    <InlineData(GetType(EB152a))>
    <InlineData(GetType(EB152b))>
    <InlineData(GetType(EB152p))>
    Public Sub Pauta_do_periodo_imprime_o_aluno_da_turma(botao As Type)
        AnoDoSessao()
        PeriodosDaTurma()
        DisciplinaDaTurma("Matemática T3")

        Assert.Contains(AlunoNaTurma.Nome, BotoesEB063AteEB163Tests.Texto(Novo(botao), AddressOf PrimeiroPeriodo))
    End Sub

    ''' <summary>With the session's class list empty, the standard sheet prints the class chosen and the CEF sheet asks for a class.</summary>
    <Fact>
    Public Sub EB152_com_a_lista_de_turmas_vazia_imprime_a_turma_ou_avisa()
        AnoDoSessao()
        PeriodosDaTurma()
        DisciplinaDaTurma("Matemática T3")
        ' An empty class list. EB152 must still print the class in FK_Turma. Once FK_Turma is 0,
        ' EB152b must warn and produce no file.
        SessionHelper.GetFromSession().Report.Turmas = New Dictionary(Of Integer, String)

        Assert.Contains(AlunoNaTurma.Nome, BotoesEB063AteEB163Tests.Texto(Novo(GetType(EB152)), AddressOf PrimeiroPeriodo))
        SessionHelper.GetFromSession().Report.FK_Turma = 0
        BotoesEB003AteEB050Tests.AvisaENaoImprime(Novo(GetType(EB152b)), "Não selecionou a turma")
    End Sub

    <Fact>
    Public Sub EB160_imprime_os_professores_da_turma()
        HorarioDoProfessor(1)
        ' ligacaoprofessorturma is not filled through Linha, since it has no key column given. Any
        ' earlier link of teacher 93001 is deleted, and the cleanup is queued by teacher.
        Executa("DELETE FROM ligacaoprofessorturma WHERE fk_professor = 93001")
        Executa("INSERT INTO ligacaoprofessorturma (fk_professor, fk_turma, fk_disciplina) VALUES (93001, @p0, 93001)", AlunoNaTurma.Id)
        _limpeza.Add("DELETE FROM ligacaoprofessorturma WHERE fk_professor = 93001")

        Dim texto = BotoesEB063AteEB163Tests.Texto(New EB160())

        Assert.Contains("Professora T3", texto)
        Assert.Contains("Matemática T3", texto)
    End Sub

    <Fact>
    Public Sub EB163a_imprime_o_aluno_nao_aprovado_no_ano()
        ' The result text the report selects the student by.
        Executa("UPDATE matricula SET transitaextenso = 'Não transitou' WHERE pk_matricula = @p0", AlunoNaTurma.Id)

        Assert.Contains(AlunoNaTurma.Nome, BotoesEB063AteEB163Tests.Texto(New EB163a()))
    End Sub

    <Fact>
    Public Sub EB157_imprime_o_aluno_que_faltou_hoje_a_primeira_aula_da_turma()
        HorarioDoProfessor(DiaDeHoje())
        ' The absence is dated Today, the day whose weekday holds the class's lesson placed by
        ' HorarioDoProfessor(DiaDeHoje()).
        Linha("faltaaluno", "pk_faltaaluno", "fk_matricula, fk_disciplina, data, tempos", 93001, AlunoNaTurma.Id, 93001, Today, 1)

        Assert.Contains(AlunoNaTurma.Nome, BotoesEB063AteEB163Tests.Texto(New EB157()))
    End Sub

    <Fact>
    Public Sub EB129_imprime_o_aluno_em_estagio_da_turma()
        ' An internship starting 5 Oct 2026 for the fixture's enrolment, with no end date given.
        Linha("estagioaluno", "pk_estagioaluno", "fk_matricula, datainicio", 93001, AlunoNaTurma.Id, New Date(2026, 10, 5))

        Assert.Contains(AlunoNaTurma.Nome, BotoesEB063AteEB163Tests.Texto(New EB129()))
    End Sub

End Class
