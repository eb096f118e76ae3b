Imports System.Windows.Forms

''' <summary>The CEF certificates and term (CEF001, CEF003, CEF003N), CAF_EnsinoBasico's P108 and P109, and EB179: each button through its own print path.</summary>
Public Class BotoesCEFECAFTests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    ''' <summary>A pupil of a CEF course whose qualification record gives him the qualification, his enrolment concluded: the certificate names him.</summary>
    <Fact>
    Public Sub CEF003_certifica_o_aluno_qualificado()
        Executa("INSERT INTO curso (pk_curso, nome, fk_nivelensino, cef) VALUES (88000, 'Curso CEF H8', 7, true)")
        Executa("INSERT INTO nivelensinoano (fk_ano, fk_nivelensino) VALUES (88000, 4), (88000, 149)")
        Executa("UPDATE turma SET fk_curso = 88000, fk_ano = 88000 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE matricula SET fk_situacaodamatricula = 4, datasituacaodamatricula = '2026-06-30' WHERE pk_matricula = @p0", AlunoNaTurma.Id)
        Executa("INSERT INTO habilitacoes3ciclocef (pk_habilitacoes3ciclocef, fk_aluno, mediasociocultural, mediacientifica, mediatecnologica, ect, paf) VALUES (88000, @p0, 4, 4, 4, 4, 4)", AlunoNaTurma.Id)
        Try
            Dim avisos As String = Nothing
            Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(CEF003)), avisos)
            Assert.True(texto IsNot Nothing, avisos)
            Assert.Contains(AlunoNaTurma.Nome, texto)
            Assert.Contains("Curso CEF H8", texto)
        Finally
            Executa("DELETE FROM habilitacoes3ciclocef WHERE pk_habilitacoes3ciclocef = 88000")
            Executa("DELETE FROM nivelensinoano WHERE fk_ano = 88000")
            Executa("UPDATE turma SET fk_curso = NULL, fk_ano = NULL WHERE pk_turma = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM curso WHERE pk_curso = 88000")
        End Try
    End Sub

    ''' <summary>The renewal form of the selected student, with the guardians' consents listed (every one of the code list, unticked).</summary>
    <Fact>
    Public Sub P108_imprime_a_renovacao_do_aluno_com_os_consentimentos()
        Executa("INSERT INTO tipoconsentimento (codigo, descricao) VALUES ('H8C', 'Consentimento H8 Teste')")
        Try
            Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P108)), GetType(JEscolherDadosP056),
                                                     Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "chkIncluirConsentimentosEE").Checked = True)
            Assert.Contains(AlunoNaTurma.Nome, texto)
            Assert.Contains("H8C - Consentimento H8 Teste", texto)
        Finally
            Executa("DELETE FROM tipoconsentimento WHERE codigo = 'H8C'")
        End Try
    End Sub

    ''' <summary>The make-up season's exam calendar of every teacher names the teacher and the room of his exam.</summary>
    <Fact>
    Public Sub P109_imprime_o_calendario_das_provas_dos_docentes()
        Executa("INSERT INTO professor (pk_professor, nome) VALUES (88000, 'Docente H8 Teste')")
        Executa("INSERT INTO profissional.epocarecuperacao (pk_epocarecuperacao, anolectivo, designacao, activa) VALUES (88000, @p0, 'Época H8', true)", AlunoNaTurma.Ano)
        Executa("INSERT INTO profissional.calendarioepocarecuperacao (pk_calendarioepocarecuperacao, fk_epocarecuperacao, dataprova, horaprova, salaprova, fk_professor) " &
                "VALUES (88000, 88000, '2026-07-01', '10:00', 'Sala H8', 88000)")
        Try
            Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P109)), GetType(JEscolherAluno_Todos_SeleccionadoProfissional),
                                                     Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "CkbTodosAlunos").Checked = True)
            Assert.Contains("Docente H8 Teste", texto)
            Assert.Contains("Sala H8", texto)
        Finally
            Executa("DELETE FROM profissional.calendarioepocarecuperacao WHERE pk_calendarioepocarecuperacao = 88000")
            Executa("DELETE FROM profissional.epocarecuperacao WHERE pk_epocarecuperacao = 88000")
            Executa("DELETE FROM professor WHERE pk_professor = 88000")
        End Try
    End Sub

    ''' <summary>
    ''' The canteen server (its stand-in, at the address of the school's setting) has the tickets of 1A's two students for the
    ''' day picked in the dialog, one used before the hour given: the report names the student whose ticket was not used, not the other.
    ''' </summary>
    <Fact>
    Public Sub EB179_lista_o_aluno_cuja_senha_nao_foi_usada()
        ' The session's school year (it bounds the dialog's day), loaded as the start does.
        Vars.Variaveis.CarregaSessionHelper()
        Dim senhas = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(senhas, {"1001;2026-10-01;", "1002;2026-10-01;12:30"})
        Try
            Using New Sige3Cantina.ServidorCantina(ApplicationHelper.GetFromApplication().Config.Sige3WebServiceURL, senhas)
                Dim avisos As String = Nothing
                Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB179)), avisos,
                                                   Sub(f)
                                                       Controlo(Of DateTimePicker)(f, "dtpData").Value = New Date(2026, 10, 1)
                                                       Controlo(Of MaskedTextBox)(f, "MTb_Hora").Text = "14:00"
                                                   End Sub)
                Assert.True(texto IsNot Nothing, avisos)
                Assert.Contains("Ana Sofia Martins", texto)
                Assert.DoesNotContain("Bruno Miguel Costa", texto)
            End Using
        Finally
            IO.File.Delete(senhas)
        End Try
    End Sub

    ''' <summary>A pupil of a CEF course, his enrolment concluded, graded in a subject of his class: the term (CEF001) and the certificate with grades (CEF003N) name him, the subject and the grade.</summary>
    <Theory>
    <InlineData(GetType(CEF001))>
    <InlineData(GetType(CEF003N))>
    Public Sub CEF_imprime_o_aluno_com_as_notas_do_curso(tipo As Type)
        Executa("INSERT INTO curso (pk_curso, nome, fk_nivelensino, cef) VALUES (88500, 'Curso CEF H8B', 7, true)")
        Executa("UPDATE turma SET fk_curso = 88500 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE matricula SET fk_situacaodamatricula = 4, datasituacaodamatricula = '2026-06-30' WHERE pk_matricula = @p0", AlunoNaTurma.Id)
        Executa("INSERT INTO disciplina (pk_disciplina, nome) VALUES (88500, 'Disciplina H8B')")
        Executa("INSERT INTO matrizcurricular (pk_matrizcurricular, fk_disciplina, componente) VALUES (88500, 88500, 'Sociocultural')")
        Executa("INSERT INTO ofertacurricular (pk_ofertacurricular, fk_matrizcurricular, fk_turma) VALUES (88500, 88500, @p0)", AlunoNaTurma.Id)
        Executa("INSERT INTO avaliacaodisciplina (pk_avaliacaodisciplina, fk_matricula, fk_disciplina, periodo, nota) VALUES (88500, @p0, 88500, 3, '4')", AlunoNaTurma.Id)
        Try
            Dim avisos As String = Nothing
            Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), avisos)
            Assert.True(texto IsNot Nothing, avisos)
            Assert.Contains(AlunoNaTurma.Nome, texto)
            Assert.Matches("Disciplina H8B.*4", texto.Replace(vbLf, " "))
        Finally
            Executa("DELETE FROM avaliacaodisciplina WHERE pk_avaliacaodisciplina = 88500")
            Executa("DELETE FROM ofertacurricular WHERE pk_ofertacurricular = 88500")
            Executa("DELETE FROM matrizcurricular WHERE pk_matrizcurricular = 88500")
            Executa("DELETE FROM disciplina WHERE pk_disciplina = 88500")
            Executa("UPDATE turma SET fk_curso = NULL WHERE pk_turma = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM curso WHERE pk_curso = 88500")
        End Try
    End Sub

End Class
