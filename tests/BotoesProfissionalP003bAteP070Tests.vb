Imports System.Windows.Forms

''' <summary>
''' More professional reports (P003b-P070) and EB020: made as the start makes them for the professional bar,
''' they print the rows of the fixture's class that each test adds (course, subject, module, lessons, grades).
''' </summary>
Public Class BotoesProfissionalP003bAteP070Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private Const Nome As String = AlunoNaTurma.Nome, Id As Integer = AlunoNaTurma.Id, K As Integer = 84001
    Private Const Disciplina As String = "Eletrónica Hermínia", Modulo As String = "Circuitos Hermínia", Professor As String = "Teodoro Docente Hermínia"
    Private Shared ReadOnly Tabelas As String() = {"habilitacao", "juripap", "matriculaalunopap", "actasdireccaocurso", "tempotipofalta", "linhamatriculafalta", "provarecuperacao", "epocarecuperacao", "professorsumario", "linhamatriculamodulo", "linhamatricula", "distribuicaomodulo", "modulocurricular",
        "ofertaturno", "ofertacurricular", "distribuicaocurricular", "matrizcurricular", "disciplina", "componenteformacao", "curso"}
    Private _curso As Boolean
    Private _ano As Object()

    Public Sub Dispose() Implements IDisposable.Dispose
        If _curso Then
            ApagaCurso()
            RepoeCursoNaSessao(_ano)
        End If
        _turma.Dispose()
    End Sub

    Private Shared Sub ApagaCurso()
        For Each t In Tabelas
            Executa($"DELETE FROM profissional.{t} WHERE pk_{t} = @p0", K)
        Next
        Executa("DELETE FROM professor WHERE pk_professor = @p0", K)
        Executa("DELETE FROM anocurricular WHERE pk_anocurricular = @p0", K)
    End Sub

    ''' <summary>
    ''' The class's course of three years, one subject with one module offered to the class, the student enrolled in it
    ''' with a grade, one lesson given by a teacher, and a make-up exam of the module; the session's course slots.
    ''' </summary>
    Private Sub Curso()
        _curso = True
        ApagaCurso()
        Executa("INSERT INTO profissional.curso (pk_curso, designacao) VALUES (@p0, 'Curso Técnico H4')", K)
        Executa("INSERT INTO anocurricular (pk_anocurricular, descricao, ordem) VALUES (@p0, '1.º Ano', 1)", K)
        Executa("UPDATE profissional.turma SET fk_curso = @p0, fk_ano = @p0, anocurricular = 1 WHERE pk_turma = @p1", K, Id)
        Executa("INSERT INTO profissional.componenteformacao (pk_componenteformacao, descricao, ordem) VALUES (@p0, 'Técnica', 3)", K)
        Executa("INSERT INTO profissional.disciplina (pk_disciplina, nomeextenso, sigla) VALUES (@p0, @p1, 'EH')", K, Disciplina)
        Executa("INSERT INTO profissional.matrizcurricular (pk_matrizcurricular, fk_componenteformacao, fk_disciplina, fk_curso, ordem, cargahoraria) VALUES (@p0, @p0, @p0, @p0, 1, 100)", K)
        Executa("INSERT INTO profissional.distribuicaocurricular (pk_distribuicaocurricular, ano, fk_matrizcurricular, cargahoraria) VALUES (@p0, 1, @p0, 100)", K)
        Executa("INSERT INTO profissional.ofertacurricular (pk_ofertacurricular, fk_distribuicaocurricular, fk_turma) VALUES (@p0, @p0, @p1)", K, Id)
        Executa("INSERT INTO profissional.ofertaturno (pk_ofertaturno, fk_ofertacurricular, designacao) VALUES (@p0, @p0, 'Turno')", K)
        Executa("INSERT INTO profissional.modulocurricular (pk_modulocurricular, codigo, designacao, fk_distribuicaocurricular, numero, cargahoraria) VALUES (@p0, 'M1', @p1, @p0, 1, 30)", K, Modulo)
        Executa("INSERT INTO profissional.distribuicaomodulo (pk_distribuicaomodulo, fk_modulocurricular, fk_ofertacurricular, ordem) VALUES (@p0, @p0, @p0, 1)", K)
        Executa("INSERT INTO professor (pk_professor, nome, nif) VALUES (@p0, @p1, 284001000)", K, Professor)
        Executa("INSERT INTO profissional.linhamatricula (pk_linhamatricula, fk_matricula, fk_ofertaturno) VALUES (@p0, @p1, @p0)", K, Id)
        Executa("INSERT INTO profissional.linhamatriculamodulo (pk_linhamatriculamodulo, fk_linhamatricula, fk_distribuicaomodulo, nota, datanota, equivalencia) VALUES (@p0, @p0, @p0, '14', '2026-10-20', FALSE)", K)
        Executa("INSERT INTO profissional.professorsumario (pk_professorsumario, datasumario, fk_distribuicaomodulo, fk_ofertaturno, fk_turma, fk_professor, numerotempos, sumario, numerolicao, horainicio, horafim) " &
                "VALUES (@p0, @p2, @p0, @p0, @p1, @p0, 2, 'Sumário H4', 1, '08:30', '10:00')", K, Id, Date.Today)
        Executa("INSERT INTO profissional.linhamatriculafalta (pk_linhamatriculafalta, datafalta, fk_linhamatricula) VALUES (@p0, @p1, @p0)", K, Date.Today)
        Executa("INSERT INTO profissional.tempotipofalta (pk_tempotipofalta, fk_linhamatriculafalta, fk_professorsumario, fk_tipofalta, tempo, recuperada) VALUES (@p0, @p0, @p0, 1, 1, FALSE)", K)
        Executa("INSERT INTO profissional.epocarecuperacao (pk_epocarecuperacao, anolectivo, designacao, activa) VALUES (@p0, @p1, 'Época H4', TRUE)", K, AlunoNaTurma.Ano)
        Executa("INSERT INTO profissional.provarecuperacao (pk_provarecuperacao, fk_epocarecuperacao, fk_linhamatriculamodulo, fk_professor, nota, data) VALUES (@p0, @p0, @p0, @p0, '12', '2026-11-10')", K)
        _ano = CursoNaSessao(Id, K, Disciplina)
    End Sub

    ''' <summary>
    ''' The session's course slots (the class and its three school years from 2026/2027), the school year and its terms
    ''' (data.sql's 2026 row) as the module's loading puts them, and the subject; the year's earlier values, for RepoeCursoNaSessao.
    ''' </summary>
    Friend Shared Function CursoNaSessao(turma As Integer, disciplina As Integer, nomeDisciplina As String) As Object()
        Dim sessao = SessionHelper.GetFromSession()
        With sessao.ReportProfissional
            .Cursos_IDTurma1 = turma
            .Cursos_AnoLectivo1 = "2026/2027"
            .Cursos_AnoLectivo2 = "2027/2028"
            .Cursos_AnoLectivo3 = "2028/2029"
        End With
        Dim ano As Object()
        With sessao.AnoLectivoProfissional
            ano = {.AnoLectivoTexto, .AnoLectivoInicio1Periodo, .AnoLectivoFim1Periodo, .AnoLectivoInicio2Periodo, .AnoLectivoFim2Periodo, .AnoLectivoInicio3Periodo, .AnoLectivoFim3Periodo}
            .AnoLectivoTexto = "2026/2027"
            .AnoLectivoInicio1Periodo = #9/14/2026# : .AnoLectivoFim1Periodo = #12/18/2026#
            .AnoLectivoInicio2Periodo = #1/4/2027# : .AnoLectivoFim2Periodo = #3/26/2027#
            .AnoLectivoInicio3Periodo = #4/12/2027# : .AnoLectivoFim3Periodo = #6/30/2027#
        End With
        sessao.Report.FK_Disciplina = disciplina
        sessao.Report.FK_MatrizCurricular = disciplina
        sessao.Report.Reporting_Nome_Disciplina = nomeDisciplina
        Return ano
    End Function

    ''' <summary>Clears the session's course slots, make-up exam choices and subject, and puts back the school year (when one was kept).</summary>
    Friend Shared Sub RepoeCursoNaSessao(ano As Object())
        Dim sessao = SessionHelper.GetFromSession()
        With sessao.ReportProfissional
            .Cursos_IDTurma1 = 0
            .Cursos_AnoLectivo1 = Nothing
            .Cursos_AnoLectivo2 = Nothing
            .Cursos_AnoLectivo3 = Nothing
            .Reporting_FK_Disciplina_EpocaRecuperacao = Nothing
            .Reporting_FK_Modulo_EpocaRecuperacao = 0
        End With
        If ano IsNot Nothing Then
            With sessao.AnoLectivoProfissional
                .AnoLectivoTexto = ano(0)
                .AnoLectivoInicio1Periodo = ano(1) : .AnoLectivoFim1Periodo = ano(2)
                .AnoLectivoInicio2Periodo = ano(3) : .AnoLectivoFim2Periodo = ano(4)
                .AnoLectivoInicio3Periodo = ano(5) : .AnoLectivoFim3Periodo = ano(6)
            End With
        End If
        sessao.Report.FK_Disciplina = 0
        sessao.Report.FK_MatrizCurricular = 0
        sessao.Report.Reporting_Nome_Disciplina = Nothing
    End Sub

    ''' <summary>Answers a dialog: a check box is ticked, a button clicked, a checked list's first row ticked, a combo set to "name=text" (hoje: this month).</summary>
    Private Shared Function Escolhe(escolha As String) As Action(Of Form)
        Return Sub(f)
                   Dim partes = escolha.Split("="c)
                   Dim c = Descendentes(f).First(Function(x) x.Name = partes(0))
                   If TypeOf c Is CheckBox Then CType(c, CheckBox).Checked = True
                   If TypeOf c Is Button Then CType(c, Button).PerformClick()
                   If TypeOf c Is CheckedListBox Then CType(c, CheckedListBox).SetItemChecked(0, True)
                   If TypeOf c Is ComboBox Then
                       Dim cb = CType(c, ComboBox)
                       Dim texto = If(partes(1) = "hoje", Date.Today.ToString("MMMM", New Globalization.CultureInfo("pt-PT")), partes(1))
                       cb.SelectedIndex = Enumerable.Range(0, cb.Items.Count).First(Function(n) String.Equals(cb.GetItemText(cb.Items(n)), texto, StringComparison.OrdinalIgnoreCase))
                   End If
               End Sub
    End Function

    ''' <summary>The course's reports, their dialog answered with its defaults (today's dates, the session's class), print the rows of the course.</summary>
    <Theory>
    <InlineData(GetType(P006), GetType(JEscolherDadosP006), Professor)>
    <InlineData(GetType(P006c), GetType(JEscolherDadosP006), Professor)>
    <InlineData(GetType(P014d), GetType(JEscolherDadosP014d), Nome)>
    <InlineData(GetType(P014f), GetType(JEscolherDadosP014f), Nome)>
    <InlineData(GetType(P014P), GetType(JEscolherDadosP014P), Nome)>
    <InlineData(GetType(P017), GetType(JEscolherDadosP017), Nome)>
    <InlineData(GetType(P019a), GetType(JEscolhePreImpressaoOpcoes), Modulo)>
    <InlineData(GetType(P021), GetType(JEscolherDadosP021), Nome)>
    <InlineData(GetType(P022), GetType(JEscolhePreImpressaoOpcoes), "Curso Técnico H4")>
    <InlineData(GetType(P024), GetType(JEscolherDadosP024), "Sumário H4")>
    <InlineData(GetType(P025), GetType(JEscolherDadosP025), Professor)>
    <InlineData(GetType(P026), GetType(JEscolherDadosP025), Nome)>
    <InlineData(GetType(P027), GetType(JEscolherIntervaloDatasTurmaProfissional), "Sumário H4")>
    <InlineData(GetType(P033), Nothing, Disciplina)>
    <InlineData(GetType(P043), GetType(JEscolherIntervaloDatasProfissional), Disciplina)>
    Public Sub Curso_imprime_as_linhas_do_curso(tipo As Type, dialogo As Type, esperado As String)
        Curso()
        Assert.Contains(esperado, BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(tipo), dialogo))
    End Sub

    ''' <summary>The course's reports whose dialog asks for a choice (absence type, subjects, student, month, the yes/no box).</summary>
    <Theory>
    <InlineData(GetType(P037), GetType(JEscolherTipoFaltasP037), "CkbInjustificadas", "EH")>
    <InlineData(GetType(P038), GetType(MyYesOrNoMessageBox), "BtSim", Nome)>
    <InlineData(GetType(P040), GetType(JEscolherDadosP040), "CkTodasAsDisciplinas", Modulo)>
    <InlineData(GetType(P041), GetType(JEscolherAluno_Todos_SeleccionadoProfissional), "CkbAlunoSeleccionado", Modulo)>
    <InlineData(GetType(P044), GetType(JEscolherDisciplinaProfissional), "lstDisciplinas", Disciplina)>
    <InlineData(GetType(P069), GetType(JEscolherDadosP069), "cmbNomeMes=hoje", Nome)>
    Public Sub Curso_com_a_escolha_no_dialogo_imprime(tipo As Type, dialogo As Type, escolha As String, esperado As String)
        Curso()
        Assert.Contains(esperado, BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(tipo), dialogo, Escolhe(escolha)))
    End Sub

    ''' <summary>P037, P040 and P069 printed without sending hand the map to the host on the bus, not as a download, and keep it in PDF.</summary>
    <Theory>
    <InlineData(GetType(P037), GetType(JEscolherTipoFaltasP037), "CkbInjustificadas", "EH")>
    <InlineData(GetType(P040), GetType(JEscolherDadosP040), "CkTodasAsDisciplinas", Modulo)>
    <InlineData(GetType(P069), GetType(JEscolherDadosP069), "cmbNomeMes=hoje", Nome)>
    Public Sub Sem_enviar_entrega_o_mapa_ao_anfitriao(tipo As Type, dialogo As Type, escolha As String, esperado As String)
        Curso()
        Dim b = BotoesProfissionalP002AteP048Tests.Botao(tipo)
        Dim impresso As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            BotoesProfissionalP002AteP048Tests.Imprime(b, dialogo, Escolhe(escolha))
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Assert.NotNull(impresso.Ficheiro)
        Assert.Contains(esperado, BotoesProfissionalP002AteP048Tests.TextoDoFicheiro(impresso.Ficheiro))
        Assert.NotNull(b.PDF)
    End Sub

    ''' <summary>P041 counts the student's absence in the module: one lesson time, in hours.</summary>
    <Fact>
    Public Sub P041_imprime_as_horas_de_falta_do_modulo()
        Curso()
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P041)), GetType(JEscolherAluno_Todos_SeleccionadoProfissional), Escolhe("CkbAlunoSeleccionado"))
        Assert.Contains("Circuitos Hermínia 1 0,83", texto)
    End Sub

    ''' <summary>P014e prints the attendance sheet of the class that the host's grade-sheet screen put in the session.</summary>
    <Fact>
    Public Sub P014e_imprime_a_assiduidade_da_turma_das_pautas()
        Curso()
        SessionHelper.GetFromSession().ReportProfissional.FKTurma_ParaPautasP014 = Id
        Try
            Assert.Contains(Nome, BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P014e)), GetType(JEscolherDadosP014e), Escolhe("CkbNormal")))
        Finally
            SessionHelper.GetFromSession().ReportProfissional.FKTurma_ParaPautasP014 = 0
        End Try
    End Sub

    ''' <summary>P050c prints, for every final-project (PAP) student of the class, the jury's marks and the minutes.</summary>
    <Fact>
    Public Sub P050c_imprime_o_juri_da_PAP_dos_alunos_da_turma()
        Curso()
        Executa("INSERT INTO profissional.matriculaalunopap (pk_matriculaalunopap, fk_aluno, fk_turma, projecto, nota, acta) VALUES (@p0, @p1, @p1, 'Projeto Hermínia', '16', 'Ata do júri Hermínia')", K, Id)
        Executa("INSERT INTO profissional.juripap (pk_juripap, fk_matriculaalunopap, nomejuri, nota) VALUES (@p0, @p0, 'Júri Hermínia', '16')", K)
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P050c)), GetType(JEscolherAluno_Todos_SeleccionadoProfissional), Escolhe("CkbTodosAlunos"))
        Assert.Contains(Nome, texto)
        Assert.Contains("Júri Hermínia", texto)
    End Sub

    ''' <summary>P070 prints the course council minutes that the host's minutes screen chose in the session: its chair among the members.</summary>
    <Fact>
    Public Sub P070_imprime_a_ata_do_conselho_de_curso()
        Curso()
        Executa("INSERT INTO profissional.actasdireccaocurso (pk_actasdireccaocurso, pk_actadireccaocurso, fk_presidente, fk_secretario, numero, acta, data, fk_curso) VALUES (@p0, @p0, @p0, @p0, 1, 'Assuntos Hermínia', @p1, @p0)", K, Date.Today)
        ' The professional class's terms (the minutes name the term of their date), in its extra data, read afresh by the session.
        Executa("DELETE FROM dadosextraturma WHERE fk_turma = @p0", Id)
        Call New InovarServices.DadosExtraTurmaProfissionalService().Set(Id, New InovarDal.DataStructRegular.ConfigTurmaAvaliacao With {
            .Inicio1P = #9/14/2026#, .Fim1P = #12/18/2026#, .Inicio2P = #1/4/2027#, .Fim2P = #3/26/2027#, .Inicio3P = #4/12/2027#, .Fim3P = #6/30/2027#})
        Dim sessao = SessionHelper.GetFromSession()
        sessao.ConfigTurmaProfissional.Remove(Id)
        sessao.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDC = K
        Try
            Assert.Contains(Professor, BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P070)), GetType(JEscolherProfessoresP070), Escolhe("CkProfessoresTurma")))
        Finally
            sessao.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDC = 0
            Executa("DELETE FROM dadosextraturma WHERE fk_turma = @p0", Id)
            sessao.ConfigTurmaProfissional.Remove(Id)
        End Try
    End Sub

    ''' <summary>P047 prints the non-teaching activity summaries of the session's teacher in the role chosen (class director of the fixture's class).</summary>
    <Fact>
    Public Sub P047_imprime_os_sumarios_do_cargo_do_docente()
        Curso()
        Executa("UPDATE profissional.turma SET fk_professordirectorturma = @p0 WHERE pk_turma = @p1", K, Id)
        Executa("INSERT INTO sumarioactividadenaolectiva (pk_sumarioactividadenaolectiva, fk_turma, fk_actividadenaolectiva, data, horainicio, horatermo, fk_professor, sumario) VALUES (@p0, @p1, 1, '2026-10-07', '14:00', '15:00', @p0, 'Reunião Hermínia')", K, Id)
        SessionHelper.GetFromSession().Report.FK_Professor = K
        Try
            Assert.Contains("07-10-2026 14:00 15:00", BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P047)), GetType(JEscolherCargo), Escolhe("cmbCargo=Director de Turma")))
        Finally
            SessionHelper.GetFromSession().Report.FK_Professor = 0
            Executa("DELETE FROM sumarioactividadenaolectiva WHERE pk_sumarioactividadenaolectiva = @p0", K)
        End Try
    End Sub

    ''' <summary>P049 prints the grades of the module and grading date chosen (the dates load in the background once the module is chosen).</summary>
    <Fact>
    Public Sub P049_imprime_a_pauta_do_modulo_na_data_escolhida()
        Curso()
        Dim escolhe = Sub(f As Form)
                          Dim combo = Function(n As String) Descendentes(f).OfType(Of ComboBox)().First(Function(c) c.Name = n)
                          combo("cmbDisciplinas").SelectedIndex = 0
                          combo("cmbModulos").SelectedIndex = 0
                          Aguarda(15, Function() combo("cmbDatas").Items.Count > 0)
                          combo("cmbDatas").SelectedIndex = 0
                      End Sub
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P049)), GetType(JEscolherModuloData), escolhe)
        Assert.Contains(Nome, texto)
        Assert.Contains("20-10-2026", texto)
    End Sub

    ''' <summary>The certificate and the diploma of a student who finished the course with a final average.</summary>
    <Theory>
    <InlineData(GetType(P019), GetType(JEscolherDadosP019))>
    <InlineData(GetType(P032), GetType(JEscolherDadosP032))>
    Public Sub Aluno_com_media_final_de_curso_imprime_o_diploma(tipo As Type, dialogo As Type)
        Curso()
        Executa("INSERT INTO profissional.habilitacao (pk_habilitacao, fk_matricula, mediacurso, mediacurso_declei139, pap, fct, anolectivoconclusao) VALUES (@p0, @p1, 15, 15, 16, 17, '2026')", K, Id)
        Assert.Contains(Nome, BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(tipo), dialogo))
    End Sub

    ''' <summary>The class lists of the professional class print its student.</summary>
    <Theory>
    <InlineData(GetType(P039), GetType(JEscolherDadosP039))>
    <InlineData(GetType(P068), GetType(JEscolhePreImpressaoOpcoes))>
    Public Sub Lista_da_turma_imprime_o_aluno(tipo As Type, dialogo As Type)
        Assert.Contains(Nome, BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(tipo), dialogo))
    End Sub

    ''' <summary>P039 with a class that has no students yet chosen before the fixture's class still prints the fixture's class.</summary>
    <Fact>
    Public Sub P039_salta_a_turma_sem_alunos_e_imprime_a_seguinte()
        Executa("INSERT INTO profissional.turma (pk_turma, anolectivo, designacao) VALUES (@p0, @p1, 'TV')", K, AlunoNaTurma.Ano)
        Dim sessao = SessionHelper.GetFromSession()
        Dim turmas = sessao.Report.Turmas
        sessao.Report.Turmas = New Dictionary(Of Integer, String) From {{K, "TV"}, {Id, "TT"}}
        Try
            Assert.Contains(Nome, BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P039)), GetType(JEscolherDadosP039)))
        Finally
            sessao.Report.Turmas = turmas
            Executa("DELETE FROM profissional.turma WHERE pk_turma = @p0", K)
        End Try
    End Sub

    ''' <summary>P006b counts only the lessons of the work placement (FCT) subjects.</summary>
    <Fact>
    Public Sub P006b_imprime_as_horas_da_FCT()
        Curso()
        Executa("UPDATE profissional.disciplina SET nomeextenso = 'Formação em Contexto de Trabalho (FCT)' WHERE pk_disciplina = @p0", K)
        Assert.Contains(Professor, BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P006b)), GetType(JEscolherDadosP006)))
    End Sub

    ''' <summary>
    ''' P003b prints the make-up exams of the subject and module that the host's recovery-season screen chose in the session
    ''' (ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao and Reporting_FK_Modulo_EpocaRecuperacao).
    ''' </summary>
    <Fact>
    Public Sub P003b_imprime_a_prova_de_recuperacao_do_modulo()
        Curso()
        With SessionHelper.GetFromSession().ReportProfissional
            .Reporting_FK_Disciplina_EpocaRecuperacao = New List(Of Integer) From {K}
            .Reporting_FK_Modulo_EpocaRecuperacao = K
        End With
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P003b)), GetType(JEscolherDadosP003), Escolhe("CkModuloSeleccionado"))
        Assert.Contains(Nome, texto)
        Assert.Contains("12 (doze)", texto)
    End Sub

    <Fact>
    Public Sub P003b_sem_disciplina_escolhida_avisa()
        SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao = New List(Of Integer)
        Try
            Dim b = BotoesProfissionalP002AteP048Tests.Botao(GetType(P003b))
            Assert.StartsWith("Não indicou a disciplina.", AvisoDe(Sub() b.Print(False)))
        Finally
            SessionHelper.GetFromSession().ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The fixture's bare class (no course, lessons, grades or averages) and the dialogs answered with their defaults:
    ''' each report says why it prints nothing (no rows, no final average, no contract, a choice the dialog needs).
    ''' </summary>
    <Theory>
    <InlineData(GetType(P006), GetType(JEscolherDadosP006), "Não existem registos para imprimir.")>
    <InlineData(GetType(P025), GetType(JEscolherDadosP025), "Não existem registos para imprimir.")>
    <InlineData(GetType(P019), GetType(JEscolherDadosP019), "não tem média final de curso")>
    <InlineData(GetType(P032), GetType(JEscolherDadosP032), "não tem média final de curso")>
    <InlineData(GetType(P022), GetType(JEscolhePreImpressaoOpcoes), "Ainda não existe contrato para este curso.")>
    <InlineData(GetType(P040), GetType(JEscolherDadosP040), "Não indicou a opção das disciplinas")>
    <InlineData(GetType(P044), GetType(JEscolherDisciplinaProfissional), "Não indicou nenhuma disciplina.")>
    <InlineData(GetType(P047), GetType(JEscolherCargo), "Não indicou o cargo.")>
    <InlineData(GetType(P049), GetType(JEscolherModuloData), "Não indicou o módulo.")>
    <InlineData(GetType(P069), GetType(JEscolherDadosP069), "Não indicou o Mês.")>
    <InlineData(GetType(P070), GetType(JEscolherProfessoresP070), "Não selecionou a ata para impressão.")>
    Public Sub Turma_sem_curso_com_as_escolhas_por_omissao_avisa(tipo As Type, dialogo As Type, aviso As String)
        BotoesProfissionalP002AteP048Tests.Espera = 3
        Try
            BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(tipo), dialogo)
            Assert.Fail("printed")
        Catch ex As Xunit.Sdk.TrueException
            Assert.Contains(aviso, ex.Message)
        Finally
            BotoesProfissionalP002AteP048Tests.Espera = 30
        End Try
    End Sub

    <Fact>
    Public Sub EB020_sem_aluno_escolhido_avisa()
        SessionHelper.GetFromSession().Report.FK_Aluno = 0
        Assert.Equal("Não selecionou o(a) aluno(a).", AvisoDe(Sub() JanelaPrincipal.NovoBotao(GetType(EB020)).Print(False)))
    End Sub

    <Fact>
    Public Sub EB020_imprime_o_pedido_do_aluno()
        Assert.Contains(Nome, BotoesProfissionalP002AteP048Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB020)), GetType(MyYesOrNoMessageBox), Escolhe("BtSim")))
    End Sub

End Class
