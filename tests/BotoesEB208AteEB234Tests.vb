Imports System.Windows.Forms
Imports InovarMais.Core.Shared

''' <summary>The report buttons EB208-EB234 and EFA67: each through its own print path, with the rows the test inserted.</summary>
Public Class BotoesEB208AteEB234Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private ReadOnly _linhas As New Linhas
    Private Const Id As Integer = AlunoNaTurma.Id, Nome As String = AlunoNaTurma.Nome

    ''' <summary>The module's own loading of the session (the school year, its terms), as the start does.</summary>
    Public Sub New()
        Vars.Variaveis.CarregaSessionHelper()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _linhas.Apaga()
        Dim report = SessionHelper.GetFromSession().Report
        report.IDTurma_EB208 = 0
        report.FK_Professor = 0
        _turma.Dispose()
    End Sub

    ''' <summary>Inserts a row (the first column is its key) that goes when the test ends.</summary>
    Private Sub Linha(tabela As String, colunas As String, ParamArray valores As Object())
        _linhas.Insere(tabela, colunas, valores)
    End Sub

    ''' <summary>A subject of the class (its curricular matrix and offer) with the given name.</summary>
    Private Sub DisciplinaDaTurma(nome As String)
        Linha("disciplina", "pk_disciplina, nomeextenso", 83000, nome)
        Linha("matrizcurricular", "pk_matrizcurricular, fk_disciplina", 83000, 83000)
        Linha("ofertacurricular", "pk_ofertacurricular, fk_matrizcurricular, fk_turma", 83000, 83000, Id)
    End Sub

    ''' <summary>The class's teacher of that subject, with a lesson of it in the class's timetable for the student, from the application given.</summary>
    Private Sub AulaDoDocente(aplicacao As AppItem)
        Linha("professor", "pk_professor, nome, numerodeprocesso", 83000, "Docente H3 Sopros", 8301)
        Linha("ligacaoprofessorturma", "fk_professor, fk_turma, fk_disciplina", 83000, Id, 83000)
        Linha("horario", "pk_horario, fk_turma, fk_disciplina, fk_professor, fk_actividadenaolectiva, aplicacaoorigem, listaalunos, dia, horainicio, horatermo",
              83000, Id, 83000, 83000, 0, CInt(aplicacao), "[" & Id & "]", New Date(2026, 10, 6), "10:00", "10:50")
    End Sub

    ''' <summary>
    ''' The PDF that a button that always sends its file shows in the file window (read and closed here), made as the start does; the
    ''' date dialog, where the button opens one, is answered with its date (today).
    ''' </summary>
    Private Shared Function PdfEnviado(tipo As Type) As String
        Dim botao = JanelaPrincipal.NovoBotao(tipo)
        Dim sessao = SessionHelper.GetFromSession()
        Dim ficheiro As Byte() = Nothing
        sessao.FilePreview = Nothing
        AoAbrir(Function(f) TypeOf f Is JShowFile,
                Sub(f)
                    ficheiro = sessao.FilePreview
                    f.Close()
                End Sub,
                Sub()
                    AoAbrir(Function(f) TypeOf f Is JInsereData, Sub(f) CType(Descendentes(f).Single(Function(c) c.Name = "btnOK"), Button).PerformClick(), Sub() botao.Print(True))
                    Aguarda(20, Function() ficheiro IsNot Nothing)
                End Sub)
        sessao.FilePreview = Nothing
        Return If(ficheiro Is Nothing, "(sem ficheiro)", Impresso.TextoDoPdf(ficheiro))
    End Function

    ''' <summary>Ticks every class of the dialog's class list (the select-all box).</summary>
    Private Shared Sub TodasAsTurmas(f As Form)
        For Each c In Descendentes(f).OfType(Of CheckBox)().Where(Function(x) x.Name = "chkBoxSelecionarTodos")
            c.Checked = True
        Next
    End Sub

    ''' <summary>The class sheets exported to Excel hold the student of the class ticked in the dialog's list of the school's classes.</summary>
    <Theory>
    <InlineData(GetType(EB220))>
    <InlineData(GetType(EB220a))>
    <InlineData(GetType(EB223))>
    Public Sub Pauta_em_excel_da_turma_escolhida_tem_o_aluno(tipo As Type)
        Executa("UPDATE turma SET fk_escola = 1 WHERE pk_turma = @p0", Id)
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, Nome, AddressOf TodasAsTurmas)
    End Sub

    <Fact>
    Public Sub EB234_imprime_a_ficha_periodica_do_aluno()
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB234), Nome)
    End Sub

    ''' <summary>The instrument teachers' list: the teacher, the instrument (the subject's name after its dash) and the student of the lesson.</summary>
    <Fact>
    Public Sub EB227_imprime_o_docente_o_instrumento_e_o_aluno()
        DisciplinaDaTurma("Instrumento - Oboé H3")
        AulaDoDocente(AppItem.CC_Assiduidade)
        Dim texto = PdfEnviado(GetType(EB227))
        Assert.Contains("Oboé H3", texto)
        Assert.Contains("Docente H3 Sopros", texto)
        Assert.Contains(Nome, texto)
    End Sub

    ''' <summary>The evaluation criteria of the class's subject, in the organisation (terms) its evaluation is set to: the subject and the instrument.</summary>
    <Fact>
    Public Sub EB208_imprime_os_criterios_da_disciplina_da_turma()
        Linha("curso", "pk_curso, nome", 83000, "Curso H3")
        Executa("UPDATE turma SET fk_curso = 83000 WHERE pk_turma = @p0", Id)
        DisciplinaDaTurma("Geografia H3")
        Linha("organizacao", "pk_organizacao, anoletivo, tipo, designacao", 83000, AlunoNaTurma.Ano, CInt(InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Trimestre), "Trimestres H3")
        Linha("organizacaoperiodo", "pk_organizacaoperiodo, fk_organizacao, designacao, inicio, fim", 83000, 83000, "1.º Trimestre", #9/15/2026#, #12/18/2026#)
        Linha("dadosextraturma", "fk_turma, aplicacao, dados", Id, "EB", "{""ConfigAval"":{""IdOrganizacao"":83000,""Periodos"":[{""Id"":83000,""Intercalar"":false,""Inicio"":""2026-09-15T00:00:00""}]}}")
        Linha("dominio", "pk_dominio, designacao", 83000, "Conhecimentos H3")
        Linha("subdominio", "pk_subdominio, designacao", 83000, "Teste escrito H3")
        Linha("criteriosavalv2", "pk_criteriosavalv2, aplicacao, fk_curso, anoletivo, fk_organizacao, fk_disciplina, fk_dominio, fk_subdominio, peso",
              83000, CInt(AppItem.EnsinoBasico), 83000, AlunoNaTurma.Ano, 83000, 83000, 83000, 83000, 60)
        Linha("criteriosavalv2peso", "fk_criteriosavalv2, periodo, peso", 83000, 1, 100)
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB208), "Teste escrito H3")
    End Sub

    ''' <summary>The evaluations along the year, for all the class's students with the pages of those without records: the student.</summary>
    <Fact>
    Public Sub EB229_imprime_todos_os_alunos_com_os_sem_registos()
        SessionHelper.GetFromSession().Report.IDTurma_EB208 = Id
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(New EB229(False), avisos,
                                           Sub(f)
                                               Descendentes(f).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbtnSim").Checked = True
                                               Descendentes(f).OfType(Of CheckBox)().Single(Function(c) c.Name = "ckbIncluirPaginasAlunosSemRegisto").Checked = True
                                           End Sub)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains(Nome), texto & " / " & avisos)
    End Sub

    ''' <summary>The records for the certificate: the student's learning record.</summary>
    <Fact>
    Public Sub EB230_imprime_o_registo_de_aprendizagem_do_aluno()
        Linha("registoaprendizagem", "pk_registoaprendizagem, fk_aluno, anolectivo, area, descricao", 83000, Id, AlunoNaTurma.Ano, "Ciências", "Clube de robótica H3")
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(New EB230(AppItem.EnsinoBasico), avisos)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains("Clube de robótica H3"), texto & " / " & avisos)
    End Sub

    ''' <summary>
    ''' The student's inclusive-education measure (DL 54/2018) of a category, decided in his process of the year, with its
    ''' accommodation in a subject of his enrolment and of the class.
    ''' </summary>
    Private Sub MedidaDoAluno()
        Dim app = CInt(AppItem.EnsinoBasico)
        Linha("dl54_categoria", "id, descricao, descricao_plural", 83000, "Universal H3", "Universais H3")
        Linha("dl54_processo", "id, id_aluno, ano_letivo, id_matricula, aplicacao", 83000, Id, AlunoNaTurma.Ano, Id, app)
        Linha("dl54_medida", "id, id_processo, id_categoria, descricao, decidida", 83000, 83000, 83000, "Tutoria H3", True)
        Linha("dl54_acomodacao", "id, id_categoria, descricao, nome_medida", 83000, 83000, "Tempo extra H3", "Adaptações H3")
        Linha("dl54_acomodacao_aluno", "id_acomodacao, aplicacao, id_turma, id_aluno, id_disciplina", 83000, app, Id, Id, 83000)
        Linha("dl54_aluno_turma", "id_aluno, aplicacao, id_turma, id_matricula, nome, numero_ordem", Id, app, Id, Id, Nome, 1)
        Linha("dl54_disciplina_turma", "id_turma, aplicacao, id_disciplina, nome_reduzido, nome_extenso", Id, app, 83000, "GeoH3", "Geografia H3")
        Linha("dl54_aluno_disciplina", "id_matricula, aplicacao, id_disciplina, nome_reduzido, nome_extenso", Id, app, 83000, "GeoH3", "Geografia H3")
    End Sub

    ''' <summary>The student's measure, evaluated as effective in his subject in the 1st term.</summary>
    Private Sub AvaliacaoDaMedida()
        MedidaDoAluno()
        Linha("dl54_avaliacao", "id_aluno, aplicacao, ano_letivo, id_turma, nome_aluno, id_momento, id_disciplina, nome_extenso, eficacia, obs",
              Id, CInt(AppItem.EnsinoBasico), AlunoNaTurma.Ano, Id, Nome, "1", 83000, "Geografia H3", 1, "Progresso H3")
    End Sub

    ''' <summary>The evaluations of the measures of the class chosen in the session, in the dialog's terms, exported to Excel: the student.</summary>
    <Fact>
    Public Sub EB209k_exporta_a_avaliacao_das_medidas_do_aluno()
        AvaliacaoDaMedida()
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB209k), Nome)
    End Sub

    ''' <summary>The statistics of the measures of the year: the category of the decided measure.</summary>
    <Fact>
    Public Sub EB209j_imprime_a_categoria_das_medidas_decididas()
        MedidaDoAluno()
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB209j), "Universal H3")
    End Sub

    ''' <summary>The student's accommodations per subject (EB209a, EB209c: the accommodation) and the class's decided measures (EB209d).</summary>
    <Theory>
    <InlineData(GetType(EB209a), "Tempo extra H3")>
    <InlineData(GetType(EB209c), "Tempo extra H3")>
    <InlineData(GetType(EB209d), "Tutoria H3")>
    Public Sub Medidas_do_aluno_imprimem_a_acomodacao_ou_a_medida(tipo As Type, texto As String)
        MedidaDoAluno()
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, texto)
    End Sub

    ''' <summary>With the session's list of classes (the student's) and no single class chosen: EB209c's accommodation, EB209d's measure.</summary>
    <Theory>
    <InlineData(GetType(EB209c), "Tempo extra H3")>
    <InlineData(GetType(EB209d), "Tutoria H3")>
    Public Sub Medidas_da_lista_de_turmas_da_sessao(tipo As Type, texto As String)
        MedidaDoAluno()
        SessionHelper.GetFromSession().Report.FK_Turma = 0
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, texto)
    End Sub

    ''' <summary>The accommodations of the class's students in the subject chosen in the session: the accommodation.</summary>
    <Fact>
    Public Sub EB209b_imprime_as_acomodacoes_na_disciplina_escolhida()
        MedidaDoAluno()
        Dim report = SessionHelper.GetFromSession().Report
        Dim antes = Tuple.Create(report.FK_Disciplina, report.Reporting_Nome_Disciplina)
        report.FK_Disciplina = 83000
        report.Reporting_Nome_Disciplina = "Geografia H3"
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB209b), "Tempo extra H3")
        Finally
            report.FK_Disciplina = antes.Item1
            report.Reporting_Nome_Disciplina = antes.Item2
        End Try
    End Sub

    ''' <summary>
    ''' The documents of a student's process (made for the process by the inclusive-education screen, outside this module):
    ''' the identification of the need of measures (EB209e, EB209i), the technical-pedagogical report and its programmes (EB209f,
    ''' EB209g, EB209h) print the student and the process's measure.
    ''' </summary>
    <Theory>
    <InlineData("EB209e")>
    <InlineData("EB209i")>
    <InlineData("EB209f")>
    <InlineData("EB209g")>
    <InlineData("EB209h")>
    Public Sub Documento_do_processo_imprime_a_medida_do_aluno(nome As String)
        MedidaDoAluno()
        Executa("UPDATE dl54_processo SET nome_turma = 'TT', ano_aluno = '1.º', nivel_ensino = '1.º Ciclo', id_escola = 1, data_sinalizacao = '2026-10-01', fundamentacao = 'Dificuldades H3' WHERE id = 83000")
        Dim tipo = GetType(EB209e).Assembly.GetType("EnsinoBasico." & nome)
        Dim botao = CType(If(tipo.GetConstructor({GetType(Integer)}) IsNot Nothing, Activator.CreateInstance(tipo, 83000),
                             Activator.CreateInstance(tipo, 83000, New Func(Of Relatorios.Alunos.EB209_RTP_PEI_PIT.Relatorio, Boolean)(Function(r) True))), IAmReportButton)
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(botao, avisos)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains(Nome) AndAlso texto.Contains("Tutoria H3"), texto & " / " & avisos)
    End Sub

    ''' <summary>The evaluation of the measures' effectiveness in the 1st term: the student's subject and its observation.</summary>
    <Fact>
    Public Sub EB209L_imprime_a_avaliacao_das_medidas_na_disciplina()
        AvaliacaoDaMedida()
        Dim report = SessionHelper.GetFromSession().Report
        Dim antes = report.AppItemTurma
        ' The application of the chosen class, which the class list of the host's main screen set.
        report.AppItemTurma = AppItem.EnsinoBasico
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB209L), "Geografia H3")
        Finally
            report.AppItemTurma = antes
        End Try
    End Sub

    ''' <summary>A teacher of the school who teaches the subject in the class (of the school), chosen in the session.</summary>
    Private Sub DocenteDaTurma()
        Executa("UPDATE turma SET fk_escola = 1 WHERE pk_turma = @p0", Id)
        DisciplinaDaTurma("Geografia H3")
        Linha("professor", "pk_professor, nome, fk_escola", 83000, "Docente H3 Geografia", 1)
        Linha("ligacaoprofessorturma", "fk_professor, fk_turma, fk_disciplina", 83000, Id, 83000)
        SessionHelper.GetFromSession().Report.FK_Professor = 83000
    End Sub

    ''' <summary>
    ''' The signed-in user is the teacher (a user who is not of the direction gets only himself ticked in the dialog's list);
    ''' the action runs, then the user is the one before.
    ''' </summary>
    Private Shared Sub ComoODocente(acao As Action)
        Dim utilizador = SessionHelper.GetFromSession().User
        Dim antes = utilizador.IDProfessor
        utilizador.IDProfessor = 83000
        Try
            acao()
        Finally
            utilizador.IDProfessor = antes
        End Try
    End Sub

    ''' <summary>The service distribution of the teacher ticked in the dialog: his class's subject.</summary>
    <Fact>
    Public Sub EB210_imprime_a_distribuicao_de_servico_do_docente()
        DocenteDaTurma()
        ComoODocente(Sub() BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB210), "Geografia H3"))
    End Sub

    ''' <summary>The service distribution of the teacher it is made for (by the teacher's own screen, outside this module): his subject.</summary>
    <Fact>
    Public Sub EB210b_imprime_a_distribuicao_de_servico_do_seu_docente()
        DocenteDaTurma()
        SessionHelper.GetFromSession().Report.FK_Professor = 0
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(New EB210b(83000), avisos)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains("Geografia H3"), texto & " / " & avisos)
    End Sub

    ''' <summary>The hours taught by the teacher between the dialog's dates (the year's start to today): today's summarised lesson in his class.</summary>
    <Fact>
    Public Sub EB210c_imprime_as_aulas_sumariadas_do_docente()
        DocenteDaTurma()
        AulaDoDocente(AppItem.EnsinoBasico)
        Linha("sumario", "pk_sumario, fk_horario, fk_professor, data, texto", 83000, 83000, 83000, Today, "Rios H3")
        ComoODocente(Sub() BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB210c), "Geografia H3"))
    End Sub

    ''' <summary>The minutes of the meeting chosen (of a department for EB211, of the other meetings for EB213): its agenda and its text.</summary>
    <Theory>
    <InlineData(GetType(EB211))>
    <InlineData(GetType(EB213))>
    Public Sub Ata_da_reuniao_escolhida_imprime_a_ordem_e_o_texto(tipo As Type)
        Linha("estruturaata", "pk_estruturaata, designacao", 83000, "Conselho H3")
        Linha("ata", "pk_ata, fk_estruturaata, numero, data, textoata", 83000, 83000, 7, #12/10/2026 6:00:00 PM#, "Aprovado o plano H3.")
        Linha("ataordemtrabalhos", "fk_ata, ordem, texto", 83000, 1, "Ponto único H3")
        ReportingHelper.IDAtaDepartamento = 83000
        ReportingHelper.IDAtaOutras = 83000
        Try
            Dim avisos As String = Nothing
            Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), avisos)
            Assert.True(texto IsNot Nothing AndAlso texto.Contains("Ponto único H3") AndAlso texto.Contains("Aprovado o plano H3."), texto & " / " & avisos)
        Finally
            ReportingHelper.IDAtaDepartamento = 0
            ReportingHelper.IDAtaOutras = 0
        End Try
    End Sub

    ''' <summary>December in the dialog's month list.</summary>
    Private Shared Sub Dezembro(f As Form)
        Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = "cmbMes").SelectedValue = 12
    End Sub

    ''' <summary>The attendance sheet of the AEC teacher chosen in the session, for his AEC subject ticked in the dialog and December: today's summarised lesson.</summary>
    <Fact>
    Public Sub EB216_imprime_a_aula_sumariada_do_docente_aec_no_mes()
        DocenteDaTurma()
        Executa("UPDATE disciplina SET aec = true WHERE pk_disciplina = 83000")
        AulaDoDocente(AppItem.EnsinoBasico)
        Linha("sumario", "pk_sumario, fk_horario, fk_professor, data, texto", 83000, 83000, 83000, Today, "Jogos tradicionais H3")
        Dim report = SessionHelper.GetFromSession().Report
        report.FK_Disciplina = 83000
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB216), "Jogos tradicionais H3", AddressOf Dezembro)
        Finally
            report.FK_Disciplina = 0
        End Try
    End Sub

    ''' <summary>The monthly attendance map of the classes ticked in the dialog, for December: the class's student.</summary>
    <Fact>
    Public Sub EB218_imprime_o_mapa_do_mes_com_o_aluno()
        Executa("UPDATE turma SET fk_escola = 1 WHERE pk_turma = @p0", Id)
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB218), Nome, Sub(f)
                                                          Dezembro(f)
                                                          TodasAsTurmas(f)
                                                      End Sub)
    End Sub

    ''' <summary>The class's timetable for adult education (EFA): the subject of its lesson.</summary>
    <Fact>
    Public Sub EFA67_imprime_o_horario_da_turma_com_a_disciplina()
        DisciplinaDaTurma("Geografia H3")
        AulaDoDocente(AppItem.EnsinoBasico)
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EFA67), "Geografia H3")
    End Sub

    ''' <summary>The rules of the CEF/ECT training of the school: its clause.</summary>
    <Fact>
    Public Sub EB212_imprime_o_regulamento_da_escola()
        Linha("regulamentocefect", "pk_regulamentocefect, fk_escola, ordem, clausula, titulo, descricao", 83000, 1, 1, "1.ª", "Assiduidade H3", "O formando cumpre o horário H3.")
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB212), "O formando cumpre o horário H3.")
    End Sub

    ''' <summary>The asynchronous lessons of the class chosen in the asynchronous-lessons screen (the session), between the dialog's dates, downloaded as Excel: today's lesson.</summary>
    <Fact>
    Public Sub EB217_descarrega_as_aulas_assincronas_da_turma()
        DisciplinaDaTurma("Geografia H3")
        Linha("aulaassincrona", "pk_aulaassincrona, fk_turma, fk_disciplina, data, sumario", 83000, Id, 83000, Today, "Leitura orientada H3")
        Dim report = SessionHelper.GetFromSession().Report
        report.Assinc_Fk_Turma = Id
        report.Assinc_App = AppItem.EnsinoBasico
        report.Assinc_Nome_Turma = "TT"
        Dim ficheiro = IO.Path.Combine(InovarMais.Core.Web.Downloads.DownloadFolder(), "AulasAssincronas TT.xlsx")
        IO.File.Delete(ficheiro)
        Try
            Dim avisos As String = Nothing
            BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB217)), avisos)
            Assert.True(IO.File.Exists(ficheiro), avisos)
            Using livro As New IO.Compression.ZipArchive(New IO.MemoryStream(IO.File.ReadAllBytes(ficheiro)))
                Assert.Contains("Leitura orientada H3", String.Concat(livro.Entries.Select(Function(e) New IO.StreamReader(e.Open()).ReadToEnd())))
            End Using
        Finally
            IO.File.Delete(ficheiro)
            report.Assinc_Fk_Turma = 0
            report.Assinc_App = Nothing
            report.Assinc_Nome_Turma = Nothing
        End Try
    End Sub

    ''' <summary>The end-of-year report card, in the terminal term: the student and his subject's grade.</summary>
    <Fact>
    Public Sub EB232_imprime_a_ficha_do_aluno_no_momento_terminal()
        DisciplinaDaTurma("Geografia H3")
        Linha("avaliacaodisciplina", "pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota", 83000, Id, 83000, 3, "4")
        Dim ano = SessionHelper.GetFromSession().AnoLectivo
        Dim antes = ano.Periodo
        ano.Periodo = 3
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB232), "Geografia H3")
        Finally
            ano.Periodo = antes
        End Try
    End Sub

    ''' <summary>The student completed the 3rd cycle (his enrolment of that level passed) in the year, with his diploma's record (course, mark).</summary>
    Private Sub ConcluiuOCiclo()
        Executa("UPDATE matricula SET fk_nivel = 13 WHERE pk_matricula = @p0", Id)
        Linha("linhamatricula", "pk_linhamatricula, fk_matricula, transitaano", 83000, Id, "True")
        Linha("curso", "pk_curso, nome", 83000, "Ensino Básico H3")
        Linha("habilitacoes3ciclo", "pk_habilitacoes3ciclo, fk_aluno, fk_curriculo, anolectivo9ano, datadiploma, notamedia", 83000, Id, 83000, AlunoNaTurma.Ano, #6/30/2027#, 4)
    End Sub

    ''' <summary>The diploma of the chosen student who completed the 3rd cycle: his name.</summary>
    <Fact>
    Public Sub EB221_imprime_o_diploma_do_aluno_que_concluiu_o_ciclo()
        ConcluiuOCiclo()
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB221), Nome, AddressOf EmPdf)
    End Sub

    ''' <summary>The diplomas of the students ticked in the list of those with the cycle completed in the year (downloaded): the student's.</summary>
    <Fact>
    Public Sub EB221_X_descarrega_o_diploma_do_aluno_escolhido_na_lista()
        ConcluiuOCiclo()
        Dim texto = DescarregaEmMassa(GetType(EB221_X), GetType(JDiplomasBasicoMassa), "EB221*.pdf")
        Assert.NotNull(texto)
        Assert.Contains(Nome, texto)
    End Sub

    ''' <summary>
    ''' The corrective measures of the chosen student, printed by his class's director (the signed-in teacher) from the options
    ''' window: the measure.
    ''' </summary>
    <Fact>
    Public Sub EB219_imprime_a_medida_corretiva_do_aluno_para_o_diretor_de_turma()
        DocenteDaTurma()
        Executa("UPDATE turma SET fk_professordirectorturma = 83000 WHERE pk_turma = @p0", Id)
        Linha("medidacorretiva", "pk_medidacorretiva, fk_matricula, fk_disciplina, datamedida, medida", 83000, Id, 83000, Today, "Plano de recuperação H3")
        Dim impresso As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            ComoODocente(Sub() AoAbrir(Function(f) TypeOf f Is JEscolherDadosP117, Sub(f) CType(Descendentes(f).Single(Function(c) c.Name = "BtImprimir"), Button).PerformClick(),
                                       Sub()
                                           JanelaPrincipal.NovoBotao(GetType(EB219)).Print(False)
                                           Aguarda(20, Function() impresso.Ficheiro IsNot Nothing)
                                       End Sub))
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Assert.NotNull(impresso.Ficheiro)
        Assert.Contains("Plano de recuperação H3", Impresso.TextoDoPdf(impresso.Ficheiro))
    End Sub

    ''' <summary>The instrument timetables of a week outside the school year's terms (the date answered in the date dialog) print nothing.</summary>
    <Theory>
    <InlineData(GetType(EB224))>
    <InlineData(GetType(EB226))>
    Public Sub Horario_de_instrumentos_fora_do_ano_letivo_avisa_que_nao_ha_registos(tipo As Type)
        Dim botao = JanelaPrincipal.NovoBotao(tipo)
        Dim aviso = AvisoDe(Sub() AoAbrir(Function(f) TypeOf f Is JInsereData,
                                          Sub(f)
                                              Descendentes(f).Single(Function(c) c.Name = "txtData").Text = "01-02-2020"
                                              CType(Descendentes(f).Single(Function(c) c.Name = "btnOK"), Button).PerformClick()
                                          End Sub,
                                          Sub()
                                              botao.Print(False)
                                              Aguarda(3)
                                          End Sub))
        Assert.Equal("Não existem registos para imprimir.", aviso)
        Assert.Null(botao.PDF)
    End Sub

    ''' <summary>With no records (the student's accommodations; the process, which the start's buttons are made without; the report's data), the reports say so and print nothing.</summary>
    <Theory>
    <InlineData(GetType(EB209a), "Não existem registos para imprimir")>
    <InlineData(GetType(EB209e), "Não existem registos para imprimir")>
    <InlineData(GetType(EB209f), "Não existem registos para imprimir")>
    <InlineData(GetType(EB212), "Não existem dados para Imprimir")>
    Public Sub Sem_registos_avisa_e_nao_imprime(tipo As Type, aviso As String)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), aviso)
    End Sub

    ''' <summary>The reports refuse, with the reason, what the session or the dialog did not give them (a teacher, a meeting, a month), a user who is not the class's director, a student who has not completed the cycle, a term that is not the last.</summary>
    <Theory>
    <InlineData(GetType(EB210), "Tem que selecionar um docente")>
    <InlineData(GetType(EB210c), "Tem que selecionar um docente")>
    <InlineData(GetType(EB211), "Não selecionou ata")>
    <InlineData(GetType(EB213), "Não selecionou ata")>
    <InlineData(GetType(EB216), "Tem que selecionar um mês")>
    <InlineData(GetType(EB218), "Tem que selecionar um mês")>
    <InlineData(GetType(EB219), "Apenas disponivel para diretores de turma")>
    <InlineData(GetType(EB221), "ainda não completou o ciclo")>
    <InlineData(GetType(EB232), "só pode ser criado no momento letivo terminal")>
    Public Sub Relatorio_sem_o_que_pede_avisa_e_nao_imprime(tipo As Type, aviso As String)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), aviso)
    End Sub

    ''' <summary>The evaluations along the year of one student, with none chosen, warn.</summary>
    <Fact>
    Public Sub EB229_sem_aluno_escolhido_avisa()
        SessionHelper.GetFromSession().Report.FK_Aluno = 0
        BotoesEB003AteEB050Tests.AvisaENaoImprime(New EB229(False), "Não selecionou o(a) aluno(a)")
    End Sub

    ''' <summary>The class sheets with no class ticked in the dialog warn that no class was chosen.</summary>
    <Theory>
    <InlineData(GetType(EB220))>
    <InlineData(GetType(EB223))>
    Public Sub Pauta_em_excel_sem_turma_escolhida_avisa(tipo As Type)
        Executa("UPDATE turma SET fk_escola = 1 WHERE pk_turma = @p0", Id)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), "Não selecionou a turma")
    End Sub

End Class
