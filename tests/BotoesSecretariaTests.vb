Imports System.Windows.Forms

''' <summary>The report buttons of the secretariat (S*), with some of Angola (AO_*) and the CEF courses (CEF*), and A02, CC01, CT2, PLic, ..., each through its own print path.</summary>
Public Class BotoesSecretariaTests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private ReadOnly _linhas As New Linhas

    Public Sub Dispose() Implements IDisposable.Dispose
        _linhas.Apaga()
        Executa("UPDATE turma SET fk_curso = NULL, fk_ano = NULL WHERE pk_turma = @p0", AlunoNaTurma.Id)
        _turma.Dispose()
    End Sub

    ''' <summary>Inserts a row (the first column is its key) that goes when the test ends.</summary>
    Private Sub Linha(tabela As String, colunas As String, ParamArray valores As Object())
        _linhas.Insere(tabela, colunas, valores)
    End Sub

    ''' <summary>The class's course (87000) and one subject offered to it (87000, "Disc H7").</summary>
    Private Sub CursoEDisciplina()
        Linha("curso", "pk_curso, nome", 87000, "Curso H7")
        Executa("UPDATE turma SET fk_curso = 87000 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Linha("disciplina", "pk_disciplina, nome, nomeextenso, nomereduzido", 87000, "Disc H7", "Disc H7", "DH7")
        Linha("matrizcurricular", "pk_matrizcurricular, fk_disciplina, ordem", 87000, 87000, 1)
        Linha("ofertacurricular", "pk_ofertacurricular, fk_matrizcurricular, fk_turma", 87000, 87000, AlunoNaTurma.Id)
    End Sub

    Private Shared Sub NomeCompleto(f As Form)
        Descendentes(f).OfType(Of RadioButton)().Where(Function(r) r.Name = "rbtnNao" OrElse r.Name = "rbtnCompleto").ToList().ForEach(Sub(r) r.Checked = True)
    End Sub

    ''' <summary>The options dialog answered with its defaults (1st term): the file holds the class's student.</summary>
    <Theory>
    <InlineData(GetType(AO_19))>
    <InlineData(GetType(AO_27a_2025))>
    <InlineData(GetType(AO_27b_2025))>
    <InlineData(GetType(S08))>
    <InlineData(GetType(S15))>
    <InlineData(GetType(S15Ex))>
    <InlineData(GetType(S16Ex))>
    <InlineData(GetType(S26))>
    Public Sub Botao_com_opcoes_imprime_o_aluno(tipo As Type)
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, AlunoNaTurma.Nome)
    End Sub

    ''' <summary>The class sheets of the class's course and subjects, with the full name: the file lists the student.</summary>
    <Theory>
    <InlineData(GetType(AO_06))>
    <InlineData(GetType(S07))>
    <InlineData(GetType(S07a))>
    <InlineData(GetType(S07b))>
    <InlineData(GetType(S19))>
    Public Sub Pauta_do_curso_e_disciplinas_da_turma_imprime_o_aluno(tipo As Type)
        CursoEDisciplina()
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, AlunoNaTurma.Nome, AddressOf NomeCompleto)
    End Sub

    ''' <summary>The Angolan certificates name the student's province and municipality of birth.</summary>
    <Theory>
    <InlineData(GetType(AO_17))>
    <InlineData(GetType(AO_18))>
    Public Sub Certidao_angolana_imprime_o_aluno_e_a_provincia(tipo As Type)
        Linha("ao_provincia", "pk_ao_provincia, designacao", 87000, "Huíla H7")
        Linha("ao_municipio", "pk_ao_municipio, designacao", 87000, "Lubango H7")
        Executa("UPDATE identaluno SET fk_provincia = 87000, fk_municipio = 87000 WHERE pk_identaluno = @p0", AlunoNaTurma.Id)
        Dim avisos As String = Nothing
        Dim texto = If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), avisos), avisos)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Lubango H7", texto)
    End Sub

    ''' <summary>Without the records the report rests on (a CEF enrolment, grades, a course, qualifications), the button warns and prints nothing.</summary>
    <Theory>
    <InlineData(GetType(CEF002), "selecionado(a) não teve CEF.")>
    <InlineData(GetType(CEF002E), "selecionado(a) não teve CEF.")>
    <InlineData(GetType(CEF003F), "selecionado(a) não teve CEF.")>
    <InlineData(GetType(CEF003P), "selecionado(a) não teve CEF.")>
    <InlineData(GetType(CEF004), "Não existem registos para imprimir.")>
    <InlineData(GetType(CEF005), "Não existem registos para imprimir.")>
    <InlineData(GetType(CEdu001), "Não existem registos para imprimir.")>
    <InlineData(GetType(AO_06), "Não existem registos para imprimir.")>
    <InlineData(GetType(S09), "Não existem registos para imprimir.")>
    <InlineData(GetType(S11), "Não existem registos para imprimir.")>
    <InlineData(GetType(S13), "Não existem dados para imprimir.")>
    <InlineData(GetType(S14), "Não existem registos para imprimir.")>
    <InlineData(GetType(S02), "O(a) aluno(a) selecionado(a) não tem habilitações.")>
    <InlineData(GetType(S24), "Tem que selecionar um curso.")>
    Public Sub Sem_registos_avisa_e_nao_imprime(tipo As Type, aviso As String)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), aviso)
    End Sub

    ''' <summary>
    ''' The student's secondary qualification (course 87000, final grade 15, concluded in the year) and, for the exam
    ''' certificate, the external exam that the session's exam list holds: the diploma, request, term and certificates name him.
    ''' </summary>
    <Theory>
    <InlineData(GetType(S02))>
    <InlineData(GetType(S04))>
    <InlineData(GetType(S05))>
    <InlineData(GetType(S13))>
    <InlineData(GetType(S20))>
    Public Sub Habilitacao_secundaria_imprime_o_aluno(tipo As Type)
        Habilitacao()
        Dim sessao = SessionHelper.GetFromSession().Report
        sessao.lExamesExternosSecundario = New List(Of InovarServices.DALDTOs.DTODisciplinaParaExame) From {
            New InovarServices.DALDTOs.DTODisciplinaParaExame With {.Pk_Disciplina = 87000, .Fk_Tipo = 1, .CIF = "14", .NotaFinal1F = "150"}}
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(tipo, AlunoNaTurma.Nome)
        Finally
            sessao.lExamesExternosSecundario = Nothing
        End Try
    End Sub

    ''' <summary>The class ticked, no student chosen: a second enrolment of the student in the class still prints his term once.</summary>
    <Fact>
    Public Sub S05_aluno_com_duas_matriculas_na_turma_tem_um_so_termo()
        Habilitacao()
        SessionHelper.GetFromSession().Report.FK_Aluno = 0
        Dim vezes = Function()
                        Dim avisos As String = Nothing
                        Return Text.RegularExpressions.Regex.Matches(If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(S05)), avisos), avisos), AlunoNaTurma.Nome).Count
                    End Function
        Dim comUma = vezes()
        Assert.True(comUma > 0)
        Linha("matricula", "pk_matricula, fk_aluno, fk_turma, numeroordemturma", 87000, AlunoNaTurma.Id, AlunoNaTurma.Id, 2)
        Assert.Equal(comUma, vezes())
    End Sub

    ''' <summary>A print tried with no class chosen leaves no sheet behind: the next print of the same button holds the student's sheet once.</summary>
    <Fact>
    Public Sub S13_sem_turma_nao_deixa_folha_para_a_impressao_seguinte()
        Habilitacao()
        Dim sessao = SessionHelper.GetFromSession().Report
        Dim vezes = Function(b As IAmReportButton)
                        Dim avisos As String = Nothing
                        Return Text.RegularExpressions.Regex.Matches(If(BotoesEB003AteEB050Tests.Imprime(b, avisos), ""), AlunoNaTurma.Nome).Count
                    End Function
        Dim umaFolha = vezes(JanelaPrincipal.NovoBotao(GetType(S13)))
        Assert.True(umaFolha > 0)
        Dim botao = JanelaPrincipal.NovoBotao(GetType(S13))
        sessao.FK_Turma = 0
        Assert.Equal(0, vezes(botao))
        sessao.FK_Turma = AlunoNaTurma.Id
        Assert.Equal(umaFolha, vezes(botao))
    End Sub

    ''' <summary>With Word printing off in the school's settings, the diploma on the 2022 template still prints as a PDF that names the student.</summary>
    <Fact>
    Public Sub S02_modelo_2022_sem_Word_permitido_imprime_em_PDF()
        Habilitacao()
        Dim config = ApplicationHelper.GetFromApplication().Config
        Dim word = config.PermiteImpressaoWord
        config.PermiteImpressaoWord = False
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(S02), AlunoNaTurma.Nome,
                                      Sub(f) Descendentes(f).OfType(Of CheckBox)().Single(Function(c) c.Name = "ckbModeloAPartir2022").Checked = True)
        Finally
            config.PermiteImpressaoWord = word
        End Try
    End Sub

    ''' <summary>The course (internal code 87000), its subject and the student's active qualification in it, with the subject's final grade.</summary>
    Private Sub Habilitacao()
        Linha("curso", "pk_curso, nome, codigo_interno, decretolei", 87000, "Curso H7", 87000, "DL H7")
        Executa("UPDATE turma SET fk_curso = 87000 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Linha("disciplina", "pk_disciplina, nome, nomeextenso, nomereduzido", 87000, "Disc H7", "Disc H7", "DH7")
        Linha("habilitacoessecundario", "pk_habilitacoessecundario, activo, fk_aluno, fk_curriculo, codigointernocurso, transita12ano, media, mediasemef, anolectivoconclusao",
              87000, True, AlunoNaTurma.Id, 87000, "87000", True, 15, 15, AlunoNaTurma.Ano)
        Linha("habilitacoessecundariodisciplina", "fk_habilitacoessecundario, fk_disciplina, disciplina, ordem, notafinal", 87000, 87000, "Disc H7", 1, "15")
    End Sub

    ''' <summary>The text of the file that the button prints when its own dialog (of the type) is answered by the handler.</summary>
    Private Shared Function ComJanela(tipo As Type, janela As Type, trata As Action(Of Form)) As String
        Return ComJanela(JanelaPrincipal.NovoBotao(tipo), janela, trata)
    End Function

    Private Shared Function ComJanela(b As IAmReportButton, janela As Type, trata As Action(Of Form)) As String
        Dim impresso As New Impresso()
        Dim janelas As New List(Of String)
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            AoAbrir(Function(f) janela.IsInstanceOfType(f), trata, Sub() b.Print(False))
            ' A print that runs in the background hands its file on when the message loop runs the task's follow-up.
            Dim ate = Now.AddSeconds(10)
            Using relogio As New Timer With {.Interval = 100}
                ' A window that the follow-up opens (a warning, the errors' list) is read and closed.
                AddHandler relogio.Tick, Sub()
                                             For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                                                 janelas.Add(f.GetType().Name & ": " & String.Join(" ", Descendentes(f).Where(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is Label).Select(Function(c) c.Text)))
                                                 f.Close()
                                             Next
                                         End Sub
                relogio.Start()
                While impresso.Ficheiro Is Nothing AndAlso Now < ate
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
            End Using
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Assert.True(impresso.Ficheiro IsNot Nothing, String.Join(" | ", janelas))
        Return If(impresso.Extensao = ".pdf", Impresso.TextoDoPdf(impresso.Ficheiro), Text.Encoding.UTF8.GetString(impresso.Ficheiro))
    End Function

    ''' <summary>The class sheet of the terms chosen in the dialog (the 1st): the file lists the class's student.</summary>
    <Fact>
    Public Sub S03_imprime_a_pauta_do_periodo_escolhido_com_o_aluno()
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(S03), AlunoNaTurma.Nome,
                                  Sub(f)
                                      NomeCompleto(f)
                                      Controlo(Of DataGridView)(f, "dg").Rows(0).Cells(0).Value = True
                                  End Sub)
    End Sub

    ''' <summary>The attendance sheet with notes, dated in the dialog on a day of the school year that the session loaded: the file lists the student.</summary>
    <Fact>
    Public Sub S03L_com_data_do_ano_letivo_imprime_a_pauta_com_o_aluno()
        Arranque.EntraUtilizador()
        Vars.Variaveis.CarregaSessionHelper()
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(S03L), AlunoNaTurma.Nome,
                                  Sub(f)
                                      NomeCompleto(f)
                                      Controlo(Of DateTimePicker)(f, "dtpData").Value = New Date(2026, 10, 15)
                                  End Sub)
    End Sub

    ''' <summary>A date outside the active school year is refused by the dialog: nothing prints.</summary>
    <Fact>
    Public Sub S03L_com_data_fora_do_ano_letivo_avisa()
        Dim avisos As String = Nothing
        Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(S03L)), avisos, Sub(f) Controlo(Of DateTimePicker)(f, "dtpData").Value = New Date(2020, 1, 1)))
        Assert.Contains("A data não pode estar fora do alcance do ano letivo ativo.", avisos)
    End Sub

    ''' <summary>The aptitude-test sheet of the course ticked in the dialog lists the course's student.</summary>
    <Fact>
    Public Sub S24_imprime_a_pauta_do_curso_escolhido_com_o_aluno()
        Habilitacao()
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(S24), AlunoNaTurma.Nome,
                                  Sub(f)
                                      Controlo(Of RadioButton)(f, "rbtPDF").Checked = True
                                      Dim linha = Controlo(Of DataGridView)(f, "DG").Rows.Cast(Of DataGridViewRow)().First(Function(r) CInt(r.Tag) = 87000)
                                      linha.Cells("ckbImp").Value = True
                                  End Sub)
    End Sub

    ''' <summary>The student's report card (boletim) of the school year, printed from its own dialog.</summary>
    <Fact>
    Public Sub S12_imprime_o_boletim_do_aluno()
        CursoEDisciplina()
        Assert.Contains(AlunoNaTurma.Nome, ComJanela(GetType(S12), GetType(JEscolhaNotasDisciplinasS12), Sub(f) Controlo(Of Button)(f, "btImprimir").PerformClick()))
    End Sub

    ''' <summary>The request of documents (Angola): the requester typed in the dialog and the student are printed.</summary>
    <Fact>
    Public Sub AO_23_imprime_o_requerimento_com_o_requerente_e_o_aluno()
        Linha("ao_provincia", "pk_ao_provincia, designacao", 87000, "Huíla H7")
        Linha("ao_municipio", "pk_ao_municipio, designacao", 87000, "Lubango H7")
        Executa("UPDATE identaluno SET fk_provincia = 87000, fk_municipio = 87000, id_tipodocident = 1, outrodocident = 'BI87000' WHERE pk_identaluno = @p0", AlunoNaTurma.Id)
        Dim texto = ComJanela(GetType(AO_23), GetType(JOpcoesAO23),
                              Sub(f)
                                  Controlo(Of TextBox)(f, "txtNome").Text = "Requerente H7"
                                  Controlo(Of TextBox)(f, "txtParentesco").Text = "mãe"
                                  Controlo(Of CheckBox)(f, "ckbCertMatricula").Checked = True
                                  Controlo(Of RadioButton)(f, "rbtPDF").Checked = True
                                  Controlo(Of Button)(f, "btImprimir").PerformClick()
                              End Sub)
        Assert.Contains("Requerente H7", texto)
        Assert.Contains(AlunoNaTurma.Nome, texto)
    End Sub

    ''' <summary>The attendance terms (the class's subject with its grade) of the class's students ticked in the dialog, dated at the year's end; printed without sending, PDF keeps them.</summary>
    <Fact>
    Public Sub S06_imprime_o_termo_de_frequencia_do_aluno()
        CursoEDisciplina()
        Habilitacao()
        Linha("avaliacaodisciplina", "pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota", 87000, AlunoNaTurma.Id, 87000, 3, "15")
        Dim sessao = SessionHelper.GetFromSession().Report
        Dim antes = sessao.Reporting_Lista_Alunos_S6
        Dim b = JanelaPrincipal.NovoBotao(GetType(S06))
        Try
            Dim texto = ComJanela(b, GetType(JConfigTermos),
                                  Sub(f)
                                      Controlo(Of CheckBox)(f, "ckbFrequencia").Checked = True
                                      Controlo(Of CheckBox)(f, "ckbImprimir").Checked = True
                                      Controlo(Of Button)(f, "btImprimir").PerformClick()
                                  End Sub)
            Assert.Contains(AlunoNaTurma.Nome, texto)
            ' The date of the year's end (its 3rd term), found from the year's text.
            Assert.Contains("30-06-2027", texto)
            Assert.NotNull(b.PDF)
        Finally
            sessao.Reporting_Lista_Alunos_S6 = antes
        End Try
    End Sub

    ''' <summary>
    ''' The diplomas of the year's qualifications, the student's ticked in the dialog: they print in the background and
    ''' go, as the bulk print does, straight to the downloads folder.
    ''' </summary>
    <Fact>
    Public Sub S02_X_descarrega_o_diploma_do_aluno_escolhido()
        Habilitacao()
        Dim texto = DescarregaEmMassa(GetType(S02_X), GetType(JDiplomasSecundarioMassa))
        Assert.NotNull(texto)
        Assert.Contains(AlunoNaTurma.Nome, texto)
    End Sub

    ''' <summary>The licensing request, chosen to print: it carries the school's customer code from the database.</summary>
    <Fact>
    Public Sub PLic_imprime_o_pedido_com_o_codigo_da_escola()
        Executa("UPDATE escola SET codcliente = 'H7-87000' WHERE pk_escola = 1")
        Try
            Assert.Contains("H7-87000", ComJanela(GetType(PLic), GetType(JEscolheUmaDeDuasOpcoes),
                                                  Sub(f) GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Controlo(Of Label)(f, "lblopcaoum"), {EventArgs.Empty})))
        Finally
            Executa("UPDATE escola SET codcliente = NULL WHERE pk_escola = 1 AND codcliente = 'H7-87000'")
        End Try
    End Sub

    ''' <summary>The students whose identity document has expired: the class's student with his document.</summary>
    <Fact>
    Public Sub CC01_imprime_o_aluno_com_o_documento_caducado()
        Executa("UPDATE identaluno SET outrodocident = 'CC87000', validadedocident = @p0 WHERE pk_identaluno = @p1", Date.Today.AddDays(-10), AlunoNaTurma.Id)
        Dim avisos As String = Nothing
        Dim texto = If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(CC01)), avisos), avisos)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("CC87000", texto)
    End Sub

    ''' <summary>The lessons foreseen and given: one line per subject of the class.</summary>
    <Fact>
    Public Sub A02_imprime_as_aulas_da_disciplina_da_turma()
        CursoEDisciplina()
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(A02), "Disc H7")
    End Sub

    ''' <summary>
    ''' The characterisation of the shipped class 1A, put in the session as the main window puts the class chosen, lists its enrolled students
    ''' under the school's report logos (centre and footer) as the program loads them.
    ''' </summary>
    <Fact>
    Public Sub CT2_imprime_a_caracterizacao_com_os_alunos_da_turma()
        Dim report = SessionHelper.GetFromSession().Report
        report.Turmas = New Dictionary(Of Integer, String) From {{1, "1A"}}
        report.FK_Turma = 1
        report.Nome_Turma = "1A"
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(CT2), "Ana Sofia Martins")
    End Sub

    ''' <summary>
    ''' The same button, after warning for the fixture's class (no enrolled students), prints class 1A chosen next: the warning was
    ''' dropped once shown.
    ''' </summary>
    <Fact>
    Public Sub CT2_depois_do_aviso_sem_alunos_imprime_a_turma_seguinte()
        Dim botao = JanelaPrincipal.NovoBotao(GetType(CT2)), avisos As String = Nothing
        BotoesEB003AteEB050Tests.AvisaENaoImprime(botao, "Não existem dados a imprimir")
        Dim report = SessionHelper.GetFromSession().Report
        report.Turmas = New Dictionary(Of Integer, String) From {{1, "1A"}}
        report.FK_Turma = 1
        report.Nome_Turma = "1A"
        Dim texto = BotoesEB003AteEB050Tests.Imprime(botao, avisos)
        Assert.True(texto IsNot Nothing AndAlso texto.Contains("Ana Sofia Martins"), avisos)
    End Sub

    ''' <summary>
    ''' The student's CEF course of the 3rd cycle (a course of level CEF, its year 87000 of the 3rd cycle, one subject with the
    ''' grade 4), his enrolment concluded on 30/06/2027 and his CEF qualification.
    ''' </summary>
    Private Sub CursoCEF()
        CursoEDisciplina()
        Executa("UPDATE curso SET cef = true, fk_nivelensino = @p0 WHERE pk_curso = 87000", CInt(InovarServices.EnsinoBasico.NivelEnsino.CEF))
        Linha("nomeanoescolar", "pk_nomeanoescolar, designacao, fk_nivelensino", 87000, "9.º Ano H7", CInt(InovarServices.EnsinoBasico.NivelEnsino.Terceiro_Ciclo))
        Linha("nivelensinoano", "fk_ano, fk_nivelensino", 87000, CInt(InovarServices.EnsinoBasico.NivelEnsino.Terceiro_Ciclo))
        Executa("UPDATE turma SET fk_ano = 87000 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE matricula SET fk_situacaodamatricula = 4, datasituacaodamatricula = @p0 WHERE pk_matricula = @p1", New Date(2027, 6, 30), AlunoNaTurma.Id)
        Linha("avaliacaodisciplina", "pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota", 87000, AlunoNaTurma.Id, 87000, 3, "4")
        Linha("habilitacoes3ciclocef", "pk_habilitacoes3ciclocef, fk_aluno", 87000, AlunoNaTurma.Id)
    End Sub

    ''' <summary>The CEF diploma, certificate and records of the student's concluded CEF course name him.</summary>
    <Theory>
    <InlineData(GetType(CEF002))>
    <InlineData(GetType(CEF003F))>
    <InlineData(GetType(CEF004))>
    <InlineData(GetType(CEF005))>
    Public Sub Curso_CEF_concluido_imprime_o_aluno(tipo As Type)
        CursoCEF()
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, AlunoNaTurma.Nome)
    End Sub

    ''' <summary>A CEF enrolment not yet concluded has no completion date: the certificate warns and prints nothing.</summary>
    <Fact>
    Public Sub CEF003F_sem_data_de_conclusao_avisa_e_nao_imprime()
        CursoCEF()
        Executa("UPDATE matricula SET fk_situacaodamatricula = NULL, datasituacaodamatricula = NULL WHERE pk_matricula = @p0", AlunoNaTurma.Id)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(GetType(CEF003F)), "não tem data(s) de conclusão preenchidas.")
    End Sub

    ''' <summary>A concluded CEF course still lacks what these documents certify: the school certificate situation, a capitalised UFCD.</summary>
    <Theory>
    <InlineData(GetType(CEF002E), "não está com a situação Certificado Escolar.")>
    <InlineData(GetType(CEF003P), "não capitalizou nenhuma UFCD.")>
    Public Sub Curso_CEF_sem_o_que_certifica_avisa(tipo As Type, aviso As String)
        CursoCEF()
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), aviso)
    End Sub

    ''' <summary>The concluded CEF course ending in the situation Certificado Escolar: the diploma of school certification names the student.</summary>
    <Fact>
    Public Sub CEF002E_com_certificado_escolar_imprime_o_aluno()
        CursoCEF()
        Executa("UPDATE matricula SET transitaextenso = @p0 WHERE pk_matricula = @p1", "Certificado Escolar", AlunoNaTurma.Id)
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(CEF002E), AlunoNaTurma.Nome)
    End Sub

    ''' <summary>A technological UFCD of the concluded CEF course capitalised with 14, printed as PDF: the partial certificate names the student and lists the module.</summary>
    <Fact>
    Public Sub CEF003P_com_ufcd_capitalizada_imprime_o_aluno()
        CursoCEF()
        Executa("UPDATE matrizcurricular SET componente = @p0 WHERE pk_matrizcurricular = 87000", "Tecnológica")
        Linha("modulomatrizcurricular", "pk_modulomatrizcurricular, fk_curso, fk_matrizcurricular, numero, designacao", 87500, 87000, 87000, 1, "UFCD Soldadura H7")
        Linha("avaliacaomodulovocacional", "pk_avaliacaomodulovocacional, fk_modulomatrizcurricular, fk_matricula, data, nota", 87500, 87500, AlunoNaTurma.Id, New Date(2027, 6, 20), "14")
        Linha("ofertaturno", "pk_ofertaturno, fk_ofertacurricular", 87500, 87000)
        Linha("linhamatricula", "pk_linhamatricula, fk_matricula, fk_ofertaturno", 87500, AlunoNaTurma.Id, 87500)
        ' The class's year is also of the specific technological course (2013), whose certificate lists the modules.
        Executa("INSERT INTO nivelensinoano (fk_ano, fk_nivelensino) VALUES (87000, @p0)", CInt(InovarServices.EnsinoBasico.NivelEnsino.CursoEspecificoEducTecnologico2013))
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(CEF003P)), avisos, Sub(f) Controlo(Of RadioButton)(f, "rbtPDF").Checked = True)
        Assert.True(texto IsNot Nothing, avisos)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("1 - UFCD Soldadura H7", texto)
    End Sub

    ''' <summary>The annotations sheet of an 11th-year class (year key 15), whose subject the course has only in that year, with the full name: the file lists the student.</summary>
    <Fact>
    Public Sub S14_imprime_o_aluno_da_disciplina_terminal()
        CursoEDisciplina()
        Executa("UPDATE turma SET fk_ano = 15 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(S14), AlunoNaTurma.Nome, AddressOf NomeCompleto)
    End Sub

    ''' <summary>The student's secondary record (registo biográfico): his 10th year (year key 14) in the class, with the subject's grade.</summary>
    <Theory>
    <InlineData(GetType(S09))>
    <InlineData(GetType(S11))>
    Public Sub Registo_biografico_do_secundario_imprime_o_aluno(tipo As Type)
        CursoEDisciplina()
        Executa("UPDATE turma SET fk_ano = 14 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Linha("avaliacaodisciplina", "pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota", 87000, AlunoNaTurma.Id, 87000, 1, "15")
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, AlunoNaTurma.Nome)
    End Sub

    ''' <summary>With no enrolment chosen in the session, the complete secondary record prints the session's student.</summary>
    <Fact>
    Public Sub S11_sem_matriculas_escolhidas_imprime_o_aluno_da_sessao()
        CursoEDisciplina()
        Executa("UPDATE turma SET fk_ano = 14 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Linha("avaliacaodisciplina", "pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota", 87000, AlunoNaTurma.Id, 87000, 1, "15")
        SessionHelper.GetFromSession().Report.Matriculas = New Dictionary(Of Integer, Integer)
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(S11), AlunoNaTurma.Nome)
    End Sub

    ''' <summary>Without a class chosen (neither one nor a list), the class sheets warn before their dialog and print nothing.</summary>
    <Theory>
    <InlineData(GetType(AO_06))>
    <InlineData(GetType(S03))>
    Public Sub Sem_turma_avisa_que_nao_selecionou_a_turma(tipo As Type)
        Dim sessao = SessionHelper.GetFromSession().Report
        sessao.FK_Turma = 0
        sessao.Turmas = New Dictionary(Of Integer, String)
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        Assert.Contains("turma", AvisoDe(Sub() b.Print(False)), StringComparison.OrdinalIgnoreCase)
        Assert.Null(b.PDF)
    End Sub

    ''' <summary>After a print without sending (Print(False)), the user's click on the button downloads the terms list instead of handing it on the bus again.</summary>
    <Fact>
    Public Sub S19_clicado_depois_de_Print_False_descarrega_a_listagem()
        Dim b = JanelaPrincipal.NovoBotao(GetType(S19))
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDe(b))
        Dim ficheiro = IO.Path.Combine(InovarMais.Core.Web.Downloads.DownloadFolder(), b.NomeReduzidoRelatorio & ".pdf")
        IO.File.Delete(ficheiro)
        Dim noBus As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(noBus)
        Try
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Descendentes(CType(b, Control)).OfType(Of Button)().Single(), {EventArgs.Empty})
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(noBus)
        End Try
        Assert.Null(noBus.Ficheiro)
        Assert.True(IO.File.Exists(ficheiro))
        IO.File.Delete(ficheiro)
    End Sub

    ''' <summary>The request answered in its dialog without a student chosen: the warning names the student, nothing prints.</summary>
    <Fact>
    Public Sub AO_23_sem_aluno_avisa_e_nao_imprime()
        SessionHelper.GetFromSession().Report.FK_Aluno = 0
        Dim b = JanelaPrincipal.NovoBotao(GetType(AO_23))
        Dim aviso As String = Nothing
        AoAbrir(Function(f) TypeOf f Is JOpcoesAO23, Sub(f) aviso = AvisoDe(Sub() Controlo(Of Button)(f, "btImprimir").PerformClick()), Sub() b.Print(False))
        Assert.Equal("Não selecionou o(a) Aluno(a).", aviso)
        Assert.Null(b.PDF)
    End Sub

End Class
