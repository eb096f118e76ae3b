Imports System.Windows.Forms
Imports InovarServices.DALDTOs

''' <summary>
''' More report buttons from EB013a to EB138: each prints, through its own code and the answer its dialog
''' gets, a file that holds the rows the test inserted for the student of the fixture (AlunoNaTurma). Ids 81000-81999.
''' </summary>
Public Class BotoesEB013aAteEB138Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private Const Id As Integer = 81001
    Private Const Docente As String = "Docente H1 Teste", Disciplina As String = "Disciplina H1 Teste"

    Public Sub New()
        Vars.Variaveis.CarregaAnoLectivo()
        Limpa()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
        Executa("UPDATE anolectivo SET p1datafimintercalar = NULL, p2datafimintercalar = NULL, p3datafimintercalar = NULL WHERE ano = @p0", AlunoNaTurma.Ano)
        _turma.Dispose()
    End Sub

    Private Shared Sub Limpa()
        For Each t In {"sumario pk_sumario", "horario pk_horario", "professor pk_professor", "ofertacurricular pk_ofertacurricular", "matrizcurricular pk_matrizcurricular",
                       "disciplina pk_disciplina", "nomeanoescolar pk_nomeanoescolar", "encarregadoeducacao pk_encarregadoeducacao", "monitorempresa pk_monitorempresa",
                       "empresa pk_empresa", "actividadenaolectiva pk_actividadenaolectiva", "relatorioapoio pk_relatorioapoio", "fichaapoio pk_fichaapoio", "sumarioapoio pk_sumarioapoio", "estagioalunoclausula pk_estagioalunoclausula", "matriculaalunocefect pk_matriculaalunocefect", "protocoloestagio pk_protocoloestagio", "manualescolar pk_manualescolar", "reuniaoencarregadoeducacaobloco pk_reuniaoencarregadoeducacaobloco",
                       "reuniaoencarregadoeducacao pk_reuniaoencarregadoeducacao", "matricula pk_matricula", "identaluno pk_identaluno", "turma pk_turma"}
            Dim partes = t.Split(" "c)
            Executa($"DELETE FROM {partes(0)} WHERE {partes(1)} BETWEEN 81000 AND 81999")
        Next
    End Sub

    ''' <summary>The dates of the dialog: from 14 Sep to 15 Dec 2026.</summary>
    Private Shared Sub Datas(f As Form)
        For Each d In Descendentes(f).OfType(Of DateTimePicker)()
            d.Value = If(d.Name.IndexOf("inicio", StringComparison.OrdinalIgnoreCase) >= 0, #9/14/2026#, #12/15/2026#)
        Next
    End Sub

    ''' <summary>A Tuesday lesson of the teacher in the class's subject, summarised on 6 Oct 2026.</summary>
    Private Shared Sub AulaSumariada()
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, @p1, 1)", Id, Docente)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso, nomereduzido) VALUES (@p0, @p1, @p1, 'DH1')", Id, Disciplina)
        Executa("INSERT INTO horario (pk_horario, dia, fk_disciplina, fk_professor, fk_turma, horainicio, horatermo) VALUES (@p0, '2026-10-06', @p0, @p0, @p1, '10:00', '10:50')", Id, AlunoNaTurma.Id)
        Executa("INSERT INTO sumario (pk_sumario, fk_horario, fk_professor, data, texto, numero) VALUES (@p0, @p0, @p0, '2026-10-06', 'Frações H1', 1)", Id)
    End Sub

    ''' <summary>The class's year (nomeanoescolar) and a subject of its curriculum.</summary>
    Private Shared Sub AnoComDisciplina(pkAno As Integer, ano As String)
        Executa("INSERT INTO nomeanoescolar (pk_nomeanoescolar, designacao, nomeabreviadoparaturma) VALUES (@p0, @p1, @p1)", pkAno, ano)
        Executa("UPDATE turma SET fk_ano = @p0, fk_escola = 1 WHERE pk_turma = @p1", pkAno, AlunoNaTurma.Id)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso, nomereduzido) VALUES (@p0, @p1, @p1, 'DH1')", Id, Disciplina)
        Executa("INSERT INTO matrizcurricular (pk_matrizcurricular, fk_disciplina, ordem) VALUES (@p0, @p0, 1)", Id)
        Executa("INSERT INTO ofertacurricular (pk_ofertacurricular, fk_matrizcurricular, fk_turma) VALUES (@p0, @p0, @p1)", Id, AlunoNaTurma.Id)
    End Sub

    ''' <summary>The interim sheets of the class: the school year has the interim end date of its terms set.</summary>
    <Theory>
    <InlineData(GetType(EB013a))>
    <InlineData(GetType(EB079i))>
    Public Sub Pauta_intercalar_imprime_o_aluno(tipo As Type)
        Executa("UPDATE turma SET fk_escola = 1 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE anolectivo SET p1datafimintercalar = '2026-11-02', p2datafimintercalar = '2027-02-15', p3datafimintercalar = '2027-05-10' WHERE ano = @p0", AlunoNaTurma.Ano)

        BotoesEB003AteEB050Tests.ImprimeCom(tipo, "Quitéria")
    End Sub

    ''' <summary>The general list of the classes ticked in the dialog: the class with its director.</summary>
    <Fact>
    Public Sub EB023_imprime_a_turma_escolhida_com_o_diretor()
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, @p1, 1)", Id, Docente)
        Executa("UPDATE turma SET fk_professordirectorturma = @p0, fk_escola = 1 WHERE pk_turma = @p1", Id, AlunoNaTurma.Id)

        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB023), Docente,
                                  Sub(f)
                                      For Each linha In Descendentes(f).OfType(Of DataGridView)().SelectMany(Function(g) g.Rows.Cast(Of DataGridViewRow)())
                                          If TypeOf linha.Tag Is DTOTurmas AndAlso CType(linha.Tag, DTOTurmas).PK_Turma = AlunoNaTurma.Id Then linha.Cells(2).Value = True
                                      Next
                                  End Sub)
    End Sub

    ''' <summary>The daily summaries (EB034) and the hours taught (EB083) of the class between the dialog's dates: the teacher's lesson.</summary>
    <Theory>
    <InlineData(GetType(EB034))>
    <InlineData(GetType(EB083))>
    Public Sub Aulas_da_turma_entre_datas_imprimem_o_docente(tipo As Type)
        AulaSumariada()

        BotoesEB003AteEB050Tests.ImprimeCom(tipo, Docente, AddressOf Datas)
    End Sub

    ''' <summary>The simplified class list and the list of the guardians: the class's student.</summary>
    <Theory>
    <InlineData(GetType(EB058F))>
    <InlineData(GetType(EB062))>
    Public Sub Relacao_da_turma_imprime_o_aluno(tipo As Type)
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, "Quitéria")
    End Sub

    ''' <summary>The guardian who represents the class's parents heads the list with his contact.</summary>
    <Fact>
    Public Sub EB062_imprime_o_representante_dos_encarregados()
        Executa("INSERT INTO encarregadoeducacao (pk_encarregadoeducacao, nome, telemovel) VALUES (@p0, 'Encarregado H1', '912345678')", Id)
        Executa("UPDATE matricula SET fk_encarregadoeducacao = @p0, representantepais = true WHERE pk_matricula = @p1", Id, AlunoNaTurma.Id)

        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB062), "RepresentanteEncarregadoEducacao: Encarregado H1")
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB062), "ContactoEE: 912345678")
    End Sub

    ''' <summary>The student's timetable of the week: the lesson of the class.</summary>
    <Fact>
    Public Sub EB067_Aluno_imprime_a_aula_do_horario_da_turma()
        AulaSumariada()

        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB067_Aluno), "DH1")
    End Sub

    ''' <summary>The 1st-cycle certificate of a student of the 4th year.</summary>
    <Fact>
    Public Sub EB074_certifica_o_aluno_do_4o_ano()
        AnoComDisciplina(Id, "4º Ano")

        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB074), AlunoNaTurma.Nome)
    End Sub

    ''' <summary>The 2nd- and 3rd-cycle certificates: the subjects of the student's last year of the cycle.</summary>
    <Theory>
    <InlineData(GetType(EB094), "6º Ano")>
    <InlineData(GetType(EB095), "9º Ano")>
    Public Sub Certificado_do_ciclo_imprime_as_disciplinas_do_aluno(tipo As Type, ano As String)
        AnoComDisciplina(Id, ano)

        BotoesEB003AteEB050Tests.ImprimeCom(tipo, Disciplina)
    End Sub

    ''' <summary>The 3rd-cycle certificate names the student's identity document.</summary>
    <Fact>
    Public Sub EB095_certifica_com_o_documento_de_identificacao()
        AnoComDisciplina(Id, "9º Ano")
        Executa("UPDATE identaluno SET outrodocident = '12345678 H1' WHERE pk_identaluno = @p0", AlunoNaTurma.Id)

        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB095), "12345678 H1")
    End Sub

    ''' <summary>The same button printed again for another student: the consultation log (RGPD) of the second print names that student only.</summary>
    <Fact>
    Public Sub EB094_regista_so_o_aluno_de_cada_impressao()
        AnoComDisciplina(Id, "6º Ano")
        Executa("INSERT INTO identaluno (pk_identaluno, nome) VALUES (@p0, 'Colega H1 Teste')", Id)
        Executa("INSERT INTO matricula (pk_matricula, fk_aluno, fk_turma, numeroordemturma) VALUES (@p0, @p0, @p1, 2)", Id, AlunoNaTurma.Id)
        Dim logs = "SELECT pk_rgpd_log FROM rgpd_log WHERE vista LIKE 'EB094 %'"
        Dim apaga = {$"DELETE FROM rgpd_log_entidade WHERE fk_rgpd_log IN ({logs})", $"DELETE FROM rgpd_log WHERE pk_rgpd_log IN ({logs})"}
        Dim q = Function(sql As String) InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, sql).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray()
        For Each c In apaga : Executa(c) : Next
        Try
            Dim b = JanelaPrincipal.NovoBotao(GetType(EB094)), avisos As String = Nothing
            BotoesEB003AteEB050Tests.Imprime(b, avisos)
            SessionHelper.GetFromSession().Report.FK_Aluno = Id
            SessionHelper.GetFromSession().Report.Matriculas = New Dictionary(Of Integer, Integer) From {{Id, Id}}
            BotoesEB003AteEB050Tests.Imprime(b, avisos)
            Aguarda(20, Function() q(logs).Length = 2)

            Assert.Equal({Id}, q($"SELECT identidade FROM rgpd_log_entidade WHERE NOT consultou AND fk_rgpd_log = (SELECT max(pk_rgpd_log) FROM ({logs}) l)"))
        Finally
            For Each c In apaga : Executa(c) : Next
        End Try
    End Sub

    ''' <summary>The list of the filtered students under the title typed in its dialog.</summary>
    <Fact>
    Public Sub EB078_imprime_os_alunos_filtrados_com_o_titulo()
        Dim filtros As New DataTable()
        filtros.Columns.Add("Processo") : filtros.Columns.Add("Nome")
        SessionHelper.GetFromSession().Report.Reporting_Filtros = filtros
        filtros.Rows.Add("94017", AlunoNaTurma.Nome)
        Try
            Dim texto As String = Nothing
            AoAbrir(Function(f) TypeOf f Is Escolher_Titulo,
                    Sub(f)
                        Descendentes(f).OfType(Of TextBox)().Single(Function(t) t.Name = "txtTitulo").Text = "Alunos H1"
                        Descendentes(f).OfType(Of Button)().Single(Function(b) b.Name = "btImprimir").PerformClick()
                    End Sub,
                    Sub() texto = Impresso.TextoDe(JanelaPrincipal.NovoBotao(GetType(EB078))))

            Assert.Contains("Alunos H1", texto)
            Assert.Contains(AlunoNaTurma.Nome, texto)
        Finally
            SessionHelper.GetFromSession().Report.Reporting_Filtros = Nothing
        End Try
    End Sub

    ''' <summary>The general report prints the text it was given.</summary>
    <Fact>
    Public Sub EB105_imprime_o_relatorio_que_recebeu()
        Dim botao As New EB105 With {.Relatorio = "Relatório geral H1"}

        Assert.Contains("Relatório geral H1", Impresso.TextoDe(botao))
    End Sub

    ''' <summary>The host companies: their monitors (EB128); the company chosen in the session (EB130).</summary>
    <Theory>
    <InlineData(GetType(EB128), "Monitor H1")>
    <InlineData(GetType(EB130), "Empresa H1")>
    Public Sub Empresa_de_acolhimento_imprime_os_seus_dados(tipo As Type, texto As String)
        Executa("INSERT INTO empresa (pk_empresa, designacaosocial, morada) VALUES (@p0, 'Empresa H1', 'Rua H1')", Id)
        Executa("INSERT INTO monitorempresa (pk_monitorempresa, fk_empresa, nome) VALUES (@p0, @p0, 'Monitor H1')", Id)
        SessionHelper.GetFromSession().Report.FK_Empresa = Id
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(tipo, texto)
        Finally
            SessionHelper.GetFromSession().Report.FK_Empresa = 0
        End Try
    End Sub

    ''' <summary>The textbooks of the years chosen in the session: the subject's book.</summary>
    <Fact>
    Public Sub EB135m_imprime_o_manual_do_ano_escolhido()
        Executa("INSERT INTO nomeanoescolar (pk_nomeanoescolar, designacao) VALUES (@p0, '5º Ano')", Id)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso) VALUES (@p0, @p1, @p1)", Id, Disciplina)
        Executa("INSERT INTO manualescolar (pk_manualescolar, anolectivo, fk_ano, fk_disciplina, titulo) VALUES (@p0, @p1, @p0, @p0, 'Manual H1')", Id, AlunoNaTurma.Ano)
        Dim r = SessionHelper.GetFromSession().Report
        r.AnosManuaisEscolares = New List(Of KeyValuePair(Of Integer, String)) From {New KeyValuePair(Of Integer, String)(Id, "5º Ano")}
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB135m), "Manual H1")
        Finally
            r.AnosManuaisEscolares = New List(Of KeyValuePair(Of Integer, String))
        End Try
    End Sub

    ''' <summary>
    ''' The statistics of the data warehouse of a school year no other test loads (2031, cached for the process): the fixture's
    ''' class as H1A of the year idAno (the 5th), with the fixture's student graded 4 in the 1st term (the grade bands are the shipped ones).
    ''' </summary>
    Private Shared Sub ComArmazem(acao As Action, Optional idAno As Integer = 9, Optional nota As String = "4")
        Const Ano As Integer = 2031
        Dim limpa = Sub()
                        Executa("DELETE FROM dw_nota WHERE id_matricula = @p0", Id)
                        Executa("DELETE FROM dw_matricula WHERE id = @p0", Id)
                        Executa("DELETE FROM dw_aluno WHERE id = @p0", Id)
                        Executa("DELETE FROM dw_turma_disciplina WHERE id_turma = '9401' AND nome = @p0", Disciplina)
                        Executa("DELETE FROM dw_turma WHERE id = '9401' AND ano_letivo = @p0", Ano)
                        Executa("DELETE FROM dw_periodo WHERE ano_letivo = @p0", Ano)
                    End Sub
        Dim sessao = SessionHelper.GetFromSession()
        limpa()
        Try
            Dim inicios = {New Date(Ano, 9, 1), New Date(Ano + 1, 1, 4), New Date(Ano + 1, 4, 12)}, fins = {New Date(Ano, 12, 20), New Date(Ano + 1, 3, 31), New Date(Ano + 1, 6, 30)}
            For p = 1 To 3
                Executa("INSERT INTO dw_periodo (ano_letivo, tipo_organizacao, periodo, data_inicio, data_fim) VALUES (@p0, 0, @p1, @p2, @p3)", Ano, p, inicios(p - 1), fins(p - 1))
            Next
            Executa("INSERT INTO dw_turma (id, ano_letivo, nome, id_ano, tipo_ensino) VALUES ('9401', @p0, 'H1A', @p1, 0)", Ano, idAno)
            Executa("INSERT INTO dw_turma_disciplina (id_turma, nome, sigla, ordem) VALUES ('9401', @p0, 'DH1', 1)", Disciplina)
            Executa("INSERT INTO dw_aluno (id, numero, nome, sexo) VALUES (@p0, '81001', @p1, 'F')", Id, AlunoNaTurma.Nome)
            Executa("INSERT INTO dw_matricula (id, id_aluno, id_turma, id_ano, data_inicio) VALUES (@p0, @p0, '9401', @p1, @p2)", Id, idAno, New Date(Ano, 9, 1))
            Executa("INSERT INTO dw_nota (id_matricula, disciplina, sigla, periodo, valor) VALUES (@p0, @p1, 'DH1', 1, @p2)", Id, Disciplina, nota)
            sessao.AnoLectivo.Inteiro = Ano
            acao()
        Finally
            sessao.AnoLectivo.Inteiro = AlunoNaTurma.Ano
            limpa()
        End Try
    End Sub

    ''' <summary>The grade statistics per class (EB047) and per year (EB048): the class, and the 100 % of grades 4 of its only student.</summary>
    <Theory>
    <InlineData(GetType(EB047), "H1A")>
    <InlineData(GetType(EB048), "100")>
    Public Sub Estatistica_do_armazem_imprime_a_turma_e_as_notas(tipo As Type, texto As String)
        ComArmazem(Sub() BotoesEB003AteEB050Tests.ImprimeCom(tipo, texto))
    End Sub

    ''' <summary>The assessment record with the PDAs, made for the communications to the guardians: the student's record.</summary>
    <Fact>
    Public Sub EB060PDA_comunica_o_registo_do_aluno()
        Dim botao As New EB060PDA()

        botao.PrintComunicacoes(False, AlunoNaTurma.Id, AlunoNaTurma.Id, AlunoNaTurma.Id, New DTOReport())

        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDoPdf(botao.PDF))
    End Sub

    ''' <summary>The record of the 4th year (year id 8) of the student whose last enrolment is in it.</summary>
    <Fact>
    Public Sub EB101_imprime_o_termo_do_aluno_do_4o_ano()
        Executa("DELETE FROM nomeanoescolar WHERE pk_nomeanoescolar = 8")
        Executa("INSERT INTO nomeanoescolar (pk_nomeanoescolar, designacao) VALUES (8, '4º Ano')")
        Executa("UPDATE turma SET fk_ano = 8, fk_escola = 1 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB101), AlunoNaTurma.Nome)
        Finally
            Executa("DELETE FROM nomeanoescolar WHERE pk_nomeanoescolar = 8")
        End Try
    End Sub

    ''' <summary>The internship agreement of the company and protocol chosen: the company as an outorgante.</summary>
    <Fact>
    Public Sub EB131_imprime_o_protocolo_da_empresa()
        Executa("INSERT INTO empresa (pk_empresa, designacaosocial, morada) VALUES (@p0, 'Empresa H1', 'Rua H1')", Id)
        Executa("INSERT INTO protocoloestagio (pk_protocoloestagio, fk_empresa, titulo) VALUES (@p0, @p0, 'Protocolo H1')", Id)
        Dim r = SessionHelper.GetFromSession().Report
        r.FK_Empresa = Id : r.FK_EmpresaProtocolo = Id
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB131), "Empresa H1")
        Finally
            r.FK_Empresa = 0 : r.FK_EmpresaProtocolo = 0
        End Try
    End Sub

    ''' <summary>The basic-education certificate of the Azores, written in place on a page: the student born in 2011.</summary>
    <Fact>
    Public Sub EB03CAcores_descarrega_o_certificado_do_aluno()
        Executa("UPDATE identaluno SET nascimento = '2011-03-05' WHERE pk_identaluno = @p0", AlunoNaTurma.Id)

        Dim texto = Impresso.TextoDe(JanelaPrincipal.NovoBotao(GetType(EB03CAcores)))

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("11", texto)
    End Sub

    ''' <summary>The training contract of the student's only internship: the company and the clause written for it.</summary>
    <Fact>
    Public Sub EB112b_imprime_o_contrato_do_estagio_do_aluno()
        Executa("INSERT INTO empresa (pk_empresa, designacaosocial, morada) VALUES (@p0, 'Empresa H1', 'Rua H1')", Id)
        Executa("INSERT INTO matriculaalunocefect (pk_matriculaalunocefect, fk_aluno, fk_matricula, fk_empresa, datainicio) VALUES (@p0, @p1, @p1, @p0, '2026-10-01')", Id, AlunoNaTurma.Id)
        Executa("INSERT INTO estagioalunoclausula (pk_estagioalunoclausula, fk_estagioaluno, ordem, clausula, texto) VALUES (@p0, @p0, 1, 'Cláusula H1', 'Horário do estágio H1')", Id)

        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB112b), "Horário do estágio H1")
    End Sub

    ''' <summary>The interim assessment record of the subject chosen in the session, with the interim dates set: the class's student.</summary>
    <Fact>
    Public Sub EB115_imprime_a_avaliacao_intercalar_da_disciplina()
        AnoComDisciplina(Id, "5º Ano")
        Executa("UPDATE anolectivo SET p1datafimintercalar = '2026-11-02', p2datafimintercalar = '2027-02-15', p3datafimintercalar = '2027-05-10' WHERE ano = @p0", AlunoNaTurma.Ano)
        Dim r = SessionHelper.GetFromSession().Report
        r.FK_Disciplina = Id
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB115), "Quitéria")
        Finally
            r.FK_Disciplina = 0
            r.ResetDisciplinas()
        End Try
    End Sub

    ''' <summary>The support report of the student chosen in the support screen: the support lessons of the term, with their summary.</summary>
    <Fact>
    Public Sub EB121_imprime_as_aulas_de_apoio_do_aluno()
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, @p1, 1)", Id, Docente)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso) VALUES (@p0, @p1, @p1)", Id, Disciplina)
        Executa("INSERT INTO fichaapoio (pk_fichaapoio, fk_disciplina, fk_professorapoio) VALUES (@p0, @p0, @p0)", Id)
        Executa("INSERT INTO relatorioapoio (pk_relatorioapoio, fk_fichaapoio, nomeficheiro) VALUES (@p0, @p0, 'relatorio.pdf')", Id)
        Executa("INSERT INTO sumarioapoio (pk_sumarioapoio, fk_professor, fk_disciplina, grupo, data, horainicio, sumario) VALUES (@p0, @p0, @p0, 'G1', '2026-10-01', '10:00', 'Apoio H1')", Id)
        ReportingHelper.AlunosSeleccionadoRelatoriosApoio = New DtoApoiosImpressoes With {.pk_FichaApoio = Id, .idAluno = AlunoNaTurma.Id, .nomeAluno = AlunoNaTurma.Nome, .id_Turma = AlunoNaTurma.Id, .grupo = "G1"}
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB121), "Apoio H1")
        Finally
            ReportingHelper.AlunosSeleccionadoRelatoriosApoio = Nothing
        End Try
    End Sub

    ''' <summary>The non-teaching activities with no summary written between the dialog's dates: the teacher's Tuesday duty.</summary>
    <Fact>
    Public Sub EB132_imprime_a_atividade_nao_letiva_sem_sumario()
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, @p1, 1)", Id, Docente)
        Executa("INSERT INTO actividadenaolectiva (pk_actividadenaolectiva, descricao) VALUES (@p0, 'Cargo H1')", Id)
        Executa("INSERT INTO horario (pk_horario, dia, fk_actividadenaolectiva, fk_professor, horainicio, horatermo) VALUES (@p0, '2026-10-06', @p0, @p0, '14:00', '14:50')", Id)
        SessionHelper.GetFromSession().Report.FK_Professor = Id
        Try
            BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB132), Docente, AddressOf Datas)
        Finally
            SessionHelper.GetFromSession().Report.FK_Professor = 0
        End Try
    End Sub

    ''' <summary>The end-of-term reports of the 5th year from the data warehouse: per subject of the year (EB135cWH) and per class chosen (EB135aWH).</summary>
    <Theory>
    <InlineData(GetType(EB135cWH), "Disciplina H1 Teste")>
    <InlineData(GetType(EB135aWH), "Quitéria Teste")>
    Public Sub Relatorio_final_de_periodo_do_armazem_imprime_as_notas_do_ano(tipo As Type, texto As String)
        Dim r = SessionHelper.GetFromSession().Report
        r.IDAnoEscolarRelatorioTurmas = 9
        r.ListaTurmasRelatorioFinalDePeriodoTurma = New List(Of DTOTurmas) From {New DTOTurmas With {.PK_Turma = AlunoNaTurma.Id, .NomeTurma = "H1A"}}
        Try
            ComArmazem(Sub() BotoesEB003AteEB050Tests.ImprimeCom(tipo, texto))
        Finally
            r.IDAnoEscolarRelatorioTurmas = 0
            r.ListaTurmasRelatorioFinalDePeriodoTurma = Nothing
        End Try
    End Sub

    ''' <summary>EB135cWH: the report names the school, not a placeholder.</summary>
    <Fact>
    Public Sub EB135cWH_imprime_o_nome_da_escola()
        Dim r = SessionHelper.GetFromSession().Report, texto As String = Nothing, avisos As String = Nothing
        r.IDAnoEscolarRelatorioTurmas = 9
        r.ListaTurmasRelatorioFinalDePeriodoTurma = New List(Of DTOTurmas) From {New DTOTurmas With {.PK_Turma = AlunoNaTurma.Id, .NomeTurma = "H1A"}}
        Try
            ComArmazem(Sub() texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB135cWH)), avisos))
        Finally
            r.IDAnoEscolarRelatorioTurmas = 0
            r.ListaTurmasRelatorioFinalDePeriodoTurma = Nothing
        End Try

        Assert.Contains(Disciplina, texto)
        Assert.DoesNotContain("d.NomeEscola", texto)
    End Sub

    ''' <summary>
    ''' The end-of-term report of the 1st cycle for the class chosen, of the 4th year: its student graded B, in one subject or in 33
    ''' (more than two pages of 16 subjects hold).
    ''' </summary>
    <Theory>
    <InlineData(1)>
    <InlineData(33)>
    Public Sub EB135priWH_imprime_o_relatorio_final_da_turma_do_1o_ciclo(disciplinas As Integer)
        Executa("UPDATE turma SET fk_ano = 8 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Dim r = SessionHelper.GetFromSession().Report
        r.IDAnoEscolarRelatorioTurmas = 8
        r.ListaTurmasRelatorioFinalDePeriodoTurma = New List(Of DTOTurmas) From {New DTOTurmas With {.PK_Turma = AlunoNaTurma.Id, .NomeTurma = "H1A"}}
        Try
            ComArmazem(Sub()
                           For i = 2 To disciplinas
                               Executa("INSERT INTO dw_nota (id_matricula, disciplina, sigla, periodo, valor) VALUES (@p0, @p1, @p2, 1, 'B')", Id, $"Disciplina H1 {i:00}", $"D{i:00}")
                           Next
                           BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB135priWH), "Quitéria Teste")
                       End Sub, 8, "B")
        Finally
            r.IDAnoEscolarRelatorioTurmas = 0
            r.ListaTurmasRelatorioFinalDePeriodoTurma = Nothing
        End Try
    End Sub

    ''' <summary>Without the selection or the data the report rests on, the button says why and prints nothing.</summary>
    <Theory>
    <InlineData(GetType(EB135aWH), "Não selecionou a turma.")>
    <InlineData(GetType(EB135priWH), "Não selecionou a turma.")>
    <InlineData(GetType(EB135cWH), "Não selecionou o ano escolar.")>
    <InlineData(GetType(EB130), "Não selecionou a empresa")>
    <InlineData(GetType(EB131), "Não selecionou a empresa")>
    <InlineData(GetType(EB115), "Não indicou a turma e/ou disciplina(s).")>
    <InlineData(GetType(EB078), "tem que selecionar pelo menos o n.º de processo ou o nome")>
    <InlineData(GetType(EB101), "Este aluno não reúne as condições necessárias.")>
    <InlineData(GetType(EB112b), "Ainda não existe informação sobre o estágio deste(a) aluno(a).")>
    <InlineData(GetType(EB121), "Não selecionou o(a) aluno(a)")>
    <InlineData(GetType(EB013a), "a data intercalar do período não está definida")>
    <InlineData(GetType(EB079i), "a data intercalar do período não está definida")>
    <InlineData(GetType(EB054), "Não selecionou o(a) docente.")>
    Public Sub Sem_o_que_o_relatorio_pede_avisa_e_nao_imprime(tipo As Type, aviso As String)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), aviso)
    End Sub

    ''' <summary>With no rows for the selection (no summaries, meeting blocks, monitors, grades of the cycle), the reports say so and print nothing.</summary>
    <Theory>
    <InlineData(GetType(EB049))>
    <InlineData(GetType(EB083))>
    <InlineData(GetType(EB094))>
    <InlineData(GetType(EB095))>
    <InlineData(GetType(EB128))>
    <InlineData(GetType(EB138))>
    Public Sub Sem_registos_avisa_e_nao_imprime(tipo As Type)
        Dim avisos As String = Nothing

        Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), avisos, AddressOf Datas))
        Assert.Matches("Não existem (registos|dados) para imprimir", avisos)
    End Sub

    ''' <summary>The agreement needs the protocol chosen besides the company; the contract needs the clauses of the internship.</summary>
    <Fact>
    Public Sub Estagio_sem_protocolo_ou_clausulas_avisa()
        Executa("INSERT INTO empresa (pk_empresa, designacaosocial) VALUES (@p0, 'Empresa H1')", Id)
        Executa("INSERT INTO matriculaalunocefect (pk_matriculaalunocefect, fk_aluno, fk_matricula, fk_empresa) VALUES (@p0, @p1, @p1, @p0)", Id, AlunoNaTurma.Id)
        SessionHelper.GetFromSession().Report.FK_Empresa = Id
        Try
            Dim avisos As String = Nothing
            Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB131)), avisos))
            Assert.Contains("protocolo", avisos, StringComparison.OrdinalIgnoreCase)

            Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB112b)), avisos))
            Assert.Contains("Não estão definidas as cláusulas do contrato", avisos)
        Finally
            SessionHelper.GetFromSession().Report.FK_Empresa = 0
        End Try
    End Sub

    ''' <summary>The guardians' list asks for its format first, then warns when no class is chosen.</summary>
    <Fact>
    Public Sub EB062_sem_turma_avisa_depois_do_dialogo()
        Dim r = SessionHelper.GetFromSession().Report
        r.FK_Turma = 0 : r.Turmas = New Dictionary(Of Integer, String)
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(GetType(EB062)), "Não selecionou a turma")
    End Sub

    ''' <summary>The guardians' meetings list: the meeting's block of the class, with its subject, teacher and times, one page per subject and class.</summary>
    <Fact>
    Public Sub EB138_imprime_os_blocos_da_reuniao_com_os_encarregados()
        Const r As Integer = 81501
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, 'Professora Reunião H1', 1)", r)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso, nomereduzido) VALUES (@p0, @p1, @p1, 'CRH1')", r, "Ciências Reunião H1")
        Executa("INSERT INTO reuniaoencarregadoeducacao (pk_reuniaoencarregadoeducacao, aplicacao, fk_turma, data) VALUES (@p0, 2, @p1, @p2)", r, AlunoNaTurma.Id, #10/21/2026#)
        Executa("INSERT INTO reuniaoencarregadoeducacaobloco (pk_reuniaoencarregadoeducacaobloco, fk_reuniaoencarregadoeducacao, fk_turma, fk_disciplina, fk_professor, data, horainicio, horatermo) " &
                "VALUES (@p0, @p0, @p1, @p0, @p0, @p2, '18:30', '18:45')", r, AlunoNaTurma.Id, #10/21/2026#)
        ReportingHelper.PK_ReuniaoEncarregadoEducacao = r
        Try
            Dim avisos As String = Nothing
            Dim impresso = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB138)), avisos)

            Assert.True(impresso IsNot Nothing, avisos)
            For Each texto In {"Professora Reunião H1", "Ciências Reunião H1", "21-10-2026", "18:30"}
                Assert.Contains(texto, impresso)
            Next
        Finally
            ReportingHelper.PK_ReuniaoEncarregadoEducacao = 0
        End Try
    End Sub

End Class
