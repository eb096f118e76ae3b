Imports System.Windows.Forms

''' <summary>
''' The secondary biographical record S22, the certificates S17_X and S17, and EB189 with EB190, each through its own print path with the rows
''' the test inserts (ids 76000-76999).
''' </summary>
Public Class BotoesCertificadosSecundarioTests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    ''' <summary>The student's active secondary qualification of the year (course, one subject graded 17), with the final average given.</summary>
    Private Shared Sub Habilitacao(media As Integer)
        Executa("INSERT INTO curso (pk_curso, nome, codigo_interno) VALUES (76000, 'Curso J6', 76000)")
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso, nomereduzido) VALUES (76000, 'Disc J6', 'Disciplina J6', 'DJ6')")
        Executa("INSERT INTO habilitacoessecundario (pk_habilitacoessecundario, activo, fk_aluno, fk_curriculo, media, mediasemef, anolectivoconclusao) VALUES (76000, true, @p0, 76000, @p2, @p2, @p1)", AlunoNaTurma.Id, AlunoNaTurma.Ano, media)
        Executa("INSERT INTO habilitacoessecundariodisciplina (fk_habilitacoessecundario, fk_disciplina, ordem, notafinal) VALUES (76000, 76000, 1, '17')")
    End Sub

    Private Shared Sub SemHabilitacao()
        Executa("DELETE FROM habilitacoessecundariodisciplina WHERE fk_habilitacoessecundario = 76000")
        Executa("DELETE FROM habilitacoessecundario WHERE pk_habilitacoessecundario = 76000")
        Executa("DELETE FROM disciplina WHERE pk_disciplina = 76000")
        Executa("DELETE FROM curso WHERE pk_curso = 76000")
    End Sub

    ''' <summary>The secondary biographical record prints the student with the other document's number (type Outro when none is set).</summary>
    <Fact>
    Public Sub S22_imprime_o_aluno_com_o_outro_documento()
        Executa("UPDATE identaluno SET outrodocident = 'DOC76001', id_tipodocident = 0 WHERE pk_identaluno = @p0", AlunoNaTurma.Id)
        Dim avisos As String = Nothing
        Dim texto = If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(S22)), avisos), avisos)
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("DOC76001", texto)
    End Sub

    ''' <summary>
    ''' The secondary certificates of the year's qualifications, the student ticked in the bulk dialog: they print in
    ''' the background and go to the downloads folder, with the course, its subject and the grade.
    ''' </summary>
    <Fact>
    Public Sub S17_X_descarrega_o_certificado_do_aluno_escolhido()
        Habilitacao(15)
        Try
            Dim texto = DescarregaEmMassa(GetType(S17_X), GetType(JCertificadosSecundarioMassa))
            Assert.NotNull(texto)
            Assert.Contains(AlunoNaTurma.Nome, texto)
            Assert.Contains("Curso J6", texto)
            Assert.Contains("Disciplina J6", texto)
            Assert.Contains("17", texto)
        Finally
            SemHabilitacao()
        End Try
    End Sub

    ''' <summary>The certificate button of the selected student (its options dialog answered): the course, its subject and grade.</summary>
    <Fact>
    Public Sub S17_imprime_o_certificado_do_aluno()
        Habilitacao(15)
        Try
            Dim avisos As String = Nothing
            Dim texto = If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(S17)), avisos), avisos)
            Assert.Contains(AlunoNaTurma.Nome, texto)
            Assert.Contains("Disciplina J6", texto)
        Finally
            SemHabilitacao()
        End Try
    End Sub

    ''' <summary>A course not completed (no final average) gives no certificate: the empty-print warning.</summary>
    <Fact>
    Public Sub S17_sem_curso_concluido_avisa_que_nao_ha_registos()
        Habilitacao(0)
        Try
            Dim avisos As String = Nothing
            Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(S17)), avisos))
            Assert.Contains("registos", avisos, StringComparison.OrdinalIgnoreCase)
        Finally
            SemHabilitacao()
        End Try
    End Sub

    ''' <summary>
    ''' The vocational qualification certificate of the course chosen in the session: one line per graded module of the
    ''' course's subjects, with the student's identity document type named from its key.
    ''' </summary>
    <Fact>
    Public Sub EB189_imprime_os_modulos_avaliados_do_curso()
        Dim report = SessionHelper.GetFromSession().Report
        Dim antes = report.IDCursoSelecionadoHabilitacoesDoVocacional
        Executa("INSERT INTO curso (pk_curso, nome) VALUES (76100, 'Vocacional - Curso J6')")
        Executa("UPDATE turma SET fk_curso = 76100 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE identaluno SET outrodocident = '76100761', id_tipodocident = 5 WHERE pk_identaluno = @p0", AlunoNaTurma.Id)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso) VALUES (76100, 'Disc J6V', 'Disciplina J6V')")
        Executa("INSERT INTO matrizcurricular (pk_matrizcurricular, fk_curso, fk_disciplina, ordem) VALUES (76100, 76100, 76100, 1)")
        Executa("INSERT INTO modulomatrizcurricular (pk_modulomatrizcurricular, fk_curso, fk_matrizcurricular, numero, designacao) VALUES (76100, 76100, 76100, 1, 'Modulo J6 avaliado'), (76101, 76100, 76100, 2, 'Modulo J6 por avaliar')")
        Executa("INSERT INTO avaliacaomodulovocacional (pk_avaliacaomodulovocacional, fk_modulomatrizcurricular, fk_matricula, data, nota) VALUES (76100, 76100, @p0, @p1, '14')", AlunoNaTurma.Id, New Date(2026, 6, 15))
        report.IDCursoSelecionadoHabilitacoesDoVocacional = 76100
        Try
            Dim avisos As String = Nothing
            Dim texto = If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB189)), avisos), avisos)
            ' The layout's columns wrap long values over lines.
            texto = Text.RegularExpressions.Regex.Replace(texto, "\s+", " ")
            Assert.Contains(AlunoNaTurma.Nome, texto)
            Assert.Contains("Modulo J6 avaliado", texto)
            Assert.Contains("Cartão do Cidadão", texto)
            Assert.DoesNotContain("Modulo J6 por avaliar", texto)
        Finally
            report.IDCursoSelecionadoHabilitacoesDoVocacional = antes
            Executa("DELETE FROM avaliacaomodulovocacional WHERE pk_avaliacaomodulovocacional = 76100")
            Executa("DELETE FROM modulomatrizcurricular WHERE fk_matrizcurricular = 76100")
            Executa("DELETE FROM matrizcurricular WHERE pk_matrizcurricular = 76100")
            Executa("DELETE FROM disciplina WHERE pk_disciplina = 76100")
            Executa("UPDATE turma SET fk_curso = NULL WHERE pk_turma = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM curso WHERE pk_curso = 76100")
        End Try
    End Sub

    ''' <summary>The guardians' address labels (same file as EB189), default answer (the selected student): his guardian's address.</summary>
    <Fact>
    Public Sub EB190_imprime_a_morada_do_encarregado()
        Executa("INSERT INTO encarregadoeducacao (pk_encarregadoeducacao, nome, residencia) VALUES (76200, 'Encarregado J6', 'Rua J6 76200')")
        Executa("UPDATE matricula SET fk_encarregadoeducacao = 76200 WHERE pk_matricula = @p0", AlunoNaTurma.Id)
        Try
            Dim avisos As String = Nothing
            Dim texto = If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB190)), avisos), avisos)
            texto = Text.RegularExpressions.Regex.Replace(texto, "\s+", " ")
            Assert.Contains(AlunoNaTurma.Nome, texto)
            Assert.Contains("Rua J6 76200", texto)
        Finally
            Executa("UPDATE matricula SET fk_encarregadoeducacao = NULL WHERE pk_matricula = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM encarregadoeducacao WHERE pk_encarregadoeducacao = 76200")
        End Try
    End Sub

    ''' <summary>EB189's refusals: no student selected, and a student with no qualification in the session's course.</summary>
    <Theory>
    <InlineData(0, "Não selecionou")>
    <InlineData(AlunoNaTurma.Id, "não tem uma habilitação no ensino vocacional")>
    Public Sub EB189_avisa_sem_aluno_ou_sem_habilitacao(aluno As Integer, aviso As String)
        Dim report = SessionHelper.GetFromSession().Report
        Dim antes = report.IDCursoSelecionadoHabilitacoesDoVocacional
        report.FK_Aluno = aluno
        report.IDCursoSelecionadoHabilitacoesDoVocacional = 76100
        Try
            Dim avisos As String = Nothing
            Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB189)), avisos))
            Assert.Contains(aviso, avisos, StringComparison.OrdinalIgnoreCase)
        Finally
            report.IDCursoSelecionadoHabilitacoesDoVocacional = antes
        End Try
    End Sub

End Class
