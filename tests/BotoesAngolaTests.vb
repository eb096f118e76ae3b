Imports System.Windows.Forms

''' <summary>The report buttons of Angola (AO_*), with some of the CEF courses (CEF*), the secretariat (S*) and others (A0*, ...), each through its own print path.</summary>
Public Class BotoesAngolaTests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    ''' <summary>Answers the options dialog as a user does: the first choice of each group of options, then Print.</summary>
    Private Shared Function ComOpcoes(acao As Func(Of String)) As String
        Dim texto As String = Nothing
        AoAbrir(Function(f) TypeOf f Is JEscolhePreImpressaoOpcoes,
                Sub(f)
                    For Each g In Descendentes(f).OfType(Of RadioButton)().GroupBy(Function(x) x.Parent)
                        If Not g.Any(Function(x) x.Checked) Then g.First().Checked = True
                    Next
                    Descendentes(f).OfType(Of Button)().Single(Function(b) b.Name = "btnSave").PerformClick()
                End Sub,
                Sub() texto = acao())
        Return texto
    End Function

    <Theory>
    <InlineData(GetType(AO_21))>
    <InlineData(GetType(AO_22))>
    <InlineData(GetType(AO_25))>
    Public Sub Botao_imprime_a_turma_com_o_aluno(tipo As Type)
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDe(JanelaPrincipal.NovoBotao(tipo)))
    End Sub

    ''' <summary>The enrolment record of a student who lives in another province than the class's school: the school's province is the school's.</summary>
    <Fact>
    Public Sub AO_25_imprime_a_provincia_da_escola()
        Dim linhas As New Linhas()
        linhas.Insere("ao_provincia", "pk_ao_provincia, designacao", AlunoNaTurma.Id, "Huíla")
        linhas.Insere("ao_provincia", "pk_ao_provincia, designacao", AlunoNaTurma.Id + 1, "Benguela")
        Executa("UPDATE identaluno SET fk_provincia = @p0 WHERE pk_identaluno = @p0", AlunoNaTurma.Id)
        Executa("UPDATE turma SET fk_escola = 1 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE escola SET fk_provincia = @p0 WHERE pk_escola = 1", AlunoNaTurma.Id + 1)
        Try
            Assert.Contains("ProvinciaEscola: Benguela", Impresso.TextoDe(JanelaPrincipal.NovoBotao(GetType(AO_25))))
        Finally
            Executa("UPDATE escola SET fk_provincia = NULL WHERE pk_escola = 1")
            linhas.Apaga()
        End Try
    End Sub

    <Theory>
    <InlineData(GetType(AO_01))>
    <InlineData(GetType(AO_02))>
    <InlineData(GetType(AO_03))>
    Public Sub Botao_descarrega_a_pauta_com_o_aluno(tipo As Type)
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDe(JanelaPrincipal.NovoBotao(tipo)))
    End Sub

    <Theory>
    <InlineData(GetType(A01C))>
    <InlineData(GetType(A01D))>
    <InlineData(GetType(S23))>
    <InlineData(GetType(S25))>
    Public Sub Botao_com_opcoes_imprime_a_pauta_com_o_aluno(tipo As Type)
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        Assert.Contains(AlunoNaTurma.Nome, ComOpcoes(Function() Impresso.TextoDe(b)))
    End Sub

    ''' <summary>The student's record of assessment: one sheet per student of the class, under the student's shortened name.</summary>
    <Theory>
    <InlineData(GetType(AO_28))>
    <InlineData(GetType(AO_28F))>
    <InlineData(GetType(AO_28_2021))>
    <InlineData(GetType(AO_28F_2021))>
    <InlineData(GetType(AO_28_2025))>
    <InlineData(GetType(AO_28F_2025))>
    <InlineData(GetType(S03G))>
    Public Sub Botao_com_opcoes_imprime_a_ficha_do_aluno(tipo As Type)
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        Dim nome = New InovarServices.GLOBAL_.UtilService().ReduzNomeEColocaPriLetraMaiuscula(AlunoNaTurma.Nome)
        Assert.Contains(nome, ComOpcoes(Function() Impresso.TextoDe(b)))
    End Sub

    ''' <summary>
    ''' The buttons that build the selected classes in a background task: the file comes when the window's message
    ''' loop runs the task's follow-up, as the program's loop does after the dialog.
    ''' </summary>
    <Theory>
    <InlineData(GetType(AO_15))>
    <InlineData(GetType(AO_20))>
    <InlineData(GetType(AO_27a))>
    <InlineData(GetType(AO_27b))>
    <InlineData(GetType(S10))>
    <InlineData(GetType(S16))>
    Public Sub Botao_com_opcoes_imprime_no_fim_da_tarefa_o_aluno(tipo As Type)
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        Dim impresso As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            ComOpcoes(Function()
                          b.Print(False)
                          Return Nothing
                      End Function)
            Dim relogio = Stopwatch.StartNew()
            While impresso.Ficheiro Is Nothing AndAlso relogio.ElapsedMilliseconds < 5000
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Assert.NotNull(impresso.Ficheiro)
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDoPdf(impresso.Ficheiro))
    End Sub

    ''' <summary>Without the record the report rests on, the button warns and prints nothing.</summary>
    <Theory>
    <InlineData(GetType(AO_04), "Não existe uma habilitação.")>
    <InlineData(GetType(AO_05), "Não existe uma habilitação.")>
    <InlineData(GetType(AO_26), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26_2021), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26_2025), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26A), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26A_2021), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26A_2025), "Não existem dados para imprimir.")>
    <InlineData(GetType(CEF007), "Não existem registos para imprimir.")>
    <InlineData(GetType(S21), "Não existem registos para imprimir.")>
    Public Sub Botao_sem_registos_avisa(tipo As Type, aviso As String)
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        Assert.Equal(aviso, AvisoDe(Sub() b.Print(False)))
        Assert.Null(b.PDF)
    End Sub

    ''' <summary>A selection the report needs and the session lacks: the warning names it.</summary>
    <Theory>
    <InlineData(GetType(CEF006), "Não selecionou o(a) docente.")>
    <InlineData(GetType(CEF010), "Não selecionou o(a) docente.")>
    <InlineData(GetType(CEF009), "Não selecionou o(a) aluno(a).")>
    Public Sub Botao_sem_a_selecao_avisa(tipo As Type, aviso As String)
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        Assert.Equal(aviso, AvisoDe(Sub() b.Print(False)))
    End Sub

    ''' <summary>Checks the first option of each group of the options dialog (the period: the first term).</summary>
    Private Shared Sub Primeiras(f As Form)
        For Each g In Descendentes(f).OfType(Of RadioButton)().GroupBy(Function(x) x.Parent)
            If Not g.Any(Function(x) x.Checked) Then g.First().Checked = True
        Next
    End Sub

    ''' <summary>The term's class sheets: the dialog asks for the term, the file lists the class's student.</summary>
    <Theory>
    <InlineData(GetType(AO_11))>
    <InlineData(GetType(AO_11_2021))>
    <InlineData(GetType(AO_11_2025))>
    <InlineData(GetType(AO_16))>
    <InlineData(GetType(AO_16CR))>
    Public Sub Botao_com_periodo_imprime_a_pauta_com_o_aluno(tipo As Type)
        Assert.Contains(AlunoNaTurma.Nome, BotoesEB169AteEB231Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), AddressOf Primeiras))
    End Sub

    ''' <summary>The class's profile counts the class's students: the fixture's one.</summary>
    <Fact>
    Public Sub CT3_imprime_a_caracterizacao_com_os_alunos_da_turma()
        Assert.Contains("Alunos: 1", BotoesEB169AteEB231Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(CT3)), AddressOf Primeiras))
    End Sub

    ''' <summary>The interim assessment sheet of the student (shortened name), once the year sets the first term's interim date for the class's school.</summary>
    <Fact>
    Public Sub AO_14_imprime_a_avaliacao_intercalar_com_o_aluno()
        Executa("UPDATE turma SET fk_escola = 1 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE anolectivo SET p1datafimintercalar = @p0 WHERE ano = @p1 AND p1datafimintercalar IS NULL", New Date(2026, 11, 6), AlunoNaTurma.Ano)
        Try
            Dim nome = New InovarServices.GLOBAL_.UtilService().ReduzNomeEColocaPriLetraMaiuscula(AlunoNaTurma.Nome)
            Assert.Contains("NomeAluno: " & nome, BotoesEB169AteEB231Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(AO_14)), AddressOf Primeiras))
        Finally
            Executa("UPDATE anolectivo SET p1datafimintercalar = NULL WHERE ano = @p0 AND p1datafimintercalar = @p1", AlunoNaTurma.Ano, New Date(2026, 11, 6))
        End Try
    End Sub

    ''' <summary>The term's interim map: one page per subject offered to the class, with its students; with two classes chosen and no single one, the subjects of each.</summary>
    <Fact>
    Public Sub AO_13_imprime_o_mapa_da_disciplina_com_o_aluno()
        Executa("INSERT INTO ofertacurricular (pk_ofertacurricular, fk_turma) VALUES (@p0, @p0)", AlunoNaTurma.Id)
        Executa("INSERT INTO ofertaturno (pk_ofertaturno, fk_ofertacurricular) VALUES (@p0, @p0)", AlunoNaTurma.Id)
        Try
            Assert.Contains(AlunoNaTurma.Nome, BotoesEB169AteEB231Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(AO_13)), AddressOf Primeiras))
            Dim report = SessionHelper.GetFromSession().Report
            report.FK_Turma = 0
            report.Turmas = New Dictionary(Of Integer, String) From {{AlunoNaTurma.Id, "TT"}, {1, "1A"}}
            Dim texto = BotoesEB169AteEB231Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(AO_13)), AddressOf Primeiras)
            Assert.Contains(AlunoNaTurma.Nome, texto)
            Assert.Contains("Ana Sofia Martins", texto)
        Finally
            Executa("DELETE FROM ofertaturno WHERE pk_ofertaturno = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM ofertacurricular WHERE pk_ofertacurricular = @p0", AlunoNaTurma.Id)
        End Try
    End Sub

    ''' <summary>A subject with two domains of one graded parameter each: the map heads both parameters, the second domain's does not take the first's place.</summary>
    <Fact>
    Public Sub AO_13_imprime_os_parametros_de_cada_dominio()
        Executa("INSERT INTO ofertacurricular (pk_ofertacurricular, fk_turma, fk_matrizcurricular) VALUES (@p0, @p0, @p0)", AlunoNaTurma.Id)
        Executa("INSERT INTO ofertaturno (pk_ofertaturno, fk_ofertacurricular) VALUES (@p0, @p0)", AlunoNaTurma.Id)
        Executa("INSERT INTO areaparametrocurriculodisciplina (pk_areaparametrocurriculodisciplina, nome, ordem) VALUES (@p0, 'Oralidade', 1), (@p0 + 1, 'Escrita', 2)", AlunoNaTurma.Id)
        Executa("INSERT INTO parametrocurriculodisciplina (pk_parametrocurriculodisciplina, fk_matrizcurricular, fk_areaparametrocurriculodisciplina, parametro, ordem) " &
                "VALUES (@p0, @p0, @p0, 'Escuta com atenção', 1), (@p0 + 1, @p0, @p0 + 1, 'Escreve frases', 1)", AlunoNaTurma.Id)
        Executa("INSERT INTO avaliacaoparametro (fk_matricula, fk_parametrocurriculodisciplina, periodo, nota) VALUES (@p0, @p0, 1, 'B'), (@p0, @p0 + 1, 1, 'S')", AlunoNaTurma.Id)
        Try
            Dim texto = BotoesEB169AteEB231Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(AO_13)), AddressOf Primeiras)
            Assert.Contains("Escuta com atenção", texto)
            Assert.Contains("Escreve frases", texto)
        Finally
            Executa("DELETE FROM avaliacaoparametro WHERE fk_matricula = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM parametrocurriculodisciplina WHERE fk_matrizcurricular = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM areaparametrocurriculodisciplina WHERE pk_areaparametrocurriculodisciplina IN (@p0, @p0 + 1)", AlunoNaTurma.Id)
            Executa("DELETE FROM ofertaturno WHERE pk_ofertaturno = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM ofertacurricular WHERE pk_ofertacurricular = @p0", AlunoNaTurma.Id)
        End Try
    End Sub

End Class
