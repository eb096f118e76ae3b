Imports System.Windows.Forms

''' <summary>
''' The professional buttons P083-P135aWH and the professional Excel exports, made as the start makes them
''' for the professional bar, each through its own print path with its dialog answered.
''' </summary>
Public Class BotoesProfissionalP083AteP135Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    ''' <summary>The file's text when the button prints with its dialog (named) answered, else the windows' texts (a short wait).</summary>
    Private Shared Function Imprime(tipo As Type, dialogo As String, Optional preenche As Action(Of Form) = Nothing, Optional espera As Integer = 30) As String
        Dim d = If(dialogo Is Nothing, Nothing, tipo.Assembly.GetType("EnsinoBasico." & dialogo, True))
        BotoesProfissionalP002AteP048Tests.Espera = espera
        Try
            Return BotoesProfissionalP002AteP048Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), d, preenche)
        Catch ex As Xunit.Sdk.TrueException
            Return ex.Message
        Finally
            BotoesProfissionalP002AteP048Tests.Espera = 30
        End Try
    End Function

    ''' <summary>The class's student (of the fixture's rows) is in the printed map, sheet or workbook.</summary>
    <Theory>
    <InlineData(GetType(P104), "JEscolherDadosP104")>
    <InlineData(GetType(PExcelMediasAproveitamento), Nothing)>
    Public Sub Botao_imprime_o_aluno_da_turma(tipo As Type, dialogo As String)
        ' A PDF's line may break between the names.
        Assert.Matches("Quit(é|\\u233\?)ria\s+Turma\s+Teste", Imprime(tipo, dialogo))
    End Sub

    ''' <summary>A lesson of the class's timetable on every weekday, with no summary: the day the dialog gives (today) lists it.</summary>
    <Theory>
    <InlineData(GetType(P091), "JInsereData_Profissional")>
    <InlineData(GetType(P107), "JInsereData_Profissional")>
    <InlineData(GetType(P092), "JEscolherProfessorProfissional")>
    <InlineData(GetType(P087), "JEscolherIntervaloDatasProfissional")>
    <InlineData(GetType(P090), "JEscolherDadosP090")>
    Public Sub Sumarios_nao_elaborados_imprimem_a_aula_do_horario(tipo As Type, dialogo As String)
        Dim limpa = Sub()
                        Executa("DELETE FROM profissional.horario WHERE pk_horario BETWEEN 86001 AND 86007")
                        Executa("DELETE FROM profissional.professorsumario WHERE pk_professorsumario = 86001")
                        Executa("DELETE FROM professor WHERE pk_professor = 86001")
                    End Sub
        limpa()
        Try
            ' The class's teacher (P092's dialog lists those with a summary in the class: one, on another day).
            Executa("INSERT INTO professor (pk_professor, nome) VALUES (86001, 'Teodoro Docente H6')")
            Executa("INSERT INTO profissional.professorsumario (pk_professorsumario, fk_turma, fk_professor, datasumario, horainicio) VALUES (86001, @p0, 86001, '2026-09-15', '07:00')", AlunoNaTurma.Id)
            For dia = 1 To 7
                Executa("INSERT INTO profissional.horario (pk_horario, fk_turma, fk_professor, dia, horainicio, horatermo, disciplina) VALUES (@p0, @p1, 86001, @p2, '08:30', '09:20', 'Horta Diária H6')", 86000 + dia, AlunoNaTurma.Id, dia)
            Next
            Assert.Contains("Horta Diária H6", Imprime(tipo, dialogo))
        Finally
            limpa()
        End Try
    End Sub

    ''' <summary>P090 for all classes, printed by a teacher who directs the class: his class's lesson of every weekday, with no summary.</summary>
    <Fact>
    Public Sub P090_do_diretor_de_turma_para_todas_as_turmas_imprime_a_sua_turma()
        Dim utilizador = SessionHelper.GetFromSession().User
        utilizador.PerfilSelecionado = "PROFESSOR"
        utilizador.IDProfessor = 86001
        Executa("UPDATE profissional.turma SET fk_professordirectorturma = 86001 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Try
            For dia = 1 To 7
                Executa("INSERT INTO profissional.horario (pk_horario, fk_turma, fk_professor, dia, horainicio, horatermo, disciplina) VALUES (@p0, @p1, 86001, @p2, '08:30', '09:20', 'Horta Diária H6')", 86000 + dia, AlunoNaTurma.Id, dia)
            Next
            Assert.Contains("Horta Diária H6", Imprime(GetType(P090), "JEscolherDadosP090", Sub(f) Controlo(Of CheckBox)(f, "CkTodasTurmas").Checked = True))
        Finally
            Executa("DELETE FROM profissional.horario WHERE pk_horario BETWEEN 86001 AND 86007")
        End Try
    End Sub

    Private Shared ReadOnly TabelasDoCurso As String() = {"linhamatriculamodulo", "linhamatricula", "distribuicaomodulo", "modulocurricular", "ofertaturno", "ofertacurricular", "distribuicaocurricular", "matrizcurricular", "disciplina", "componenteformacao", "curso"}

    ''' <summary>The class's course with one subject and one module, the student enrolled in it and graded 17 today; the rows go at the end.</summary>
    Private Shared Sub ComNotaDeHoje(acao As Action)
        Dim limpa = Sub()
                        For Each t In TabelasDoCurso
                            Executa($"DELETE FROM profissional.{t} WHERE pk_{t} = 86001")
                        Next
                        Executa("UPDATE profissional.turma SET fk_curso = NULL WHERE pk_turma = @p0", AlunoNaTurma.Id)
                    End Sub
        limpa()
        Try
            Executa("INSERT INTO profissional.curso (pk_curso, designacao) VALUES (86001, 'Curso Técnico H6')")
            Executa("UPDATE profissional.turma SET fk_curso = 86001, anocurricular = 1 WHERE pk_turma = @p0", AlunoNaTurma.Id)
            Executa("INSERT INTO profissional.componenteformacao (pk_componenteformacao, descricao, ordem) VALUES (86001, 'Técnica', 3)")
            Executa("INSERT INTO profissional.disciplina (pk_disciplina, nomeextenso, sigla) VALUES (86001, 'Programação H6', 'PH6')")
            Executa("INSERT INTO profissional.matrizcurricular (pk_matrizcurricular, fk_componenteformacao, fk_disciplina, fk_curso, ordem, cargahoraria) VALUES (86001, 86001, 86001, 86001, 1, 100)")
            Executa("INSERT INTO profissional.distribuicaocurricular (pk_distribuicaocurricular, ano, fk_matrizcurricular, cargahoraria) VALUES (86001, 1, 86001, 100)")
            Executa("INSERT INTO profissional.ofertacurricular (pk_ofertacurricular, fk_distribuicaocurricular, fk_turma) VALUES (86001, 86001, @p0)", AlunoNaTurma.Id)
            Executa("INSERT INTO profissional.ofertaturno (pk_ofertaturno, fk_ofertacurricular, designacao) VALUES (86001, 86001, 'Turno')")
            Executa("INSERT INTO profissional.modulocurricular (pk_modulocurricular, codigo, designacao, fk_distribuicaocurricular, numero, cargahoraria) VALUES (86001, 'M1', 'Algoritmia H6', 86001, 1, 30)")
            Executa("INSERT INTO profissional.distribuicaomodulo (pk_distribuicaomodulo, fk_modulocurricular, fk_ofertacurricular, ordem) VALUES (86001, 86001, 86001, 1)")
            Executa("INSERT INTO profissional.linhamatricula (pk_linhamatricula, fk_matricula, fk_ofertaturno) VALUES (86001, @p0, 86001)", AlunoNaTurma.Id)
            Executa("INSERT INTO profissional.linhamatriculamodulo (pk_linhamatriculamodulo, fk_linhamatricula, fk_distribuicaomodulo, nota, datanota) VALUES (86001, 86001, 86001, '17', @p0)", Date.Today)
            acao()
        Finally
            limpa()
        End Try
    End Sub

    ''' <summary>PExcelNotas' dates (today, the dialog's default) hold the module grade given today: the workbook lists it with the student.</summary>
    <Fact>
    Public Sub PExcelNotas_exporta_as_notas_do_intervalo()
        ComNotaDeHoje(Sub()
                          Dim texto = Imprime(GetType(PExcelNotas), "JEscolherIntervaloDatasProfissional")
                          Assert.Contains(AlunoNaTurma.Nome, texto)
                          Assert.Contains("M1 Algoritmia H6", texto)
                      End Sub)
    End Sub

    ''' <summary>P110's map of the class: the subject heads a column and the student's row holds its final grade.</summary>
    <Fact>
    Public Sub P110_imprime_a_classificacao_final_da_disciplina()
        ComNotaDeHoje(Sub()
                          Dim texto = Imprime(GetType(P110), "JEscolherDadosP110")
                          Assert.Contains("PH6", texto)
                          Assert.Matches("SITFINAL\s+17\s", texto)
                          Assert.Contains("17,0", texto)
                      End Sub)
    End Sub

    ''' <summary>P110 printed in Excel, then again on the same button with no format ticked: the second file is the PDF map.</summary>
    <Fact>
    Public Sub P110_de_novo_sem_formato_imprime_em_pdf()
        ComNotaDeHoje(Sub()
                          Dim b = JanelaPrincipal.NovoBotao(GetType(P110))
                          BotoesProfissionalP002AteP048Tests.Imprime(b, GetType(JEscolherDadosP110), Sub(f) Controlo(Of CheckBox)(f, "chkExcel").Checked = True)
                          Assert.Matches("SITFINAL\s+17\s", BotoesProfissionalP002AteP048Tests.Imprime(b, GetType(JEscolherDadosP110)))
                      End Sub)
    End Sub

    ''' <summary>With the class's course and the student's module grade: the timetable of the course's subjects, and the student's record with the subject's final grade in words.</summary>
    <Theory>
    <InlineData(GetType(P105A), "JEscolherDadosP105", "Disciplina: Programação H6")>
    <InlineData(GetType(P084b), "JConfigurarP084b", "Programação H6 Técnica 17( dezassete )")>
    Public Sub Com_o_curso_da_turma_imprime_a_disciplina(tipo As Type, dialogo As String, esperado As String)
        ComNotaDeHoje(Sub() Assert.Contains(esperado, Imprime(tipo, dialogo)))
    End Sub

    ''' <summary>P098's map of the course's subjects (today's dates, the dialog's default) lists the subject with its yearly hours.</summary>
    <Fact>
    Public Sub P098_imprime_o_volume_de_formacao_das_disciplinas()
        ComNotaDeHoje(Sub() Assert.Matches("Programação H6 100\s", Imprime(GetType(P098), "JEscolherIntervaloDatasProfissional")))
    End Sub

    ''' <summary>P105B prints the timetable of the course's subjects (each with its curricular time).</summary>
    <Fact>
    Public Sub P105B_mostra_o_cronograma_das_disciplinas_do_curso()
        ComNotaDeHoje(Sub() Assert.Contains("Programação H6", Mostrado(GetType(P105B))))
    End Sub

    ''' <summary>The text of the PDF that the button, printed without sending (Print(False)), hands to the host on the bus, its dialog printed with its defaults.</summary>
    Friend Shared Function Mostrado(tipo As Type) As String
        Dim texto As String = Nothing
        Dim botao = JanelaPrincipal.NovoBotao(tipo)
        ' A preview (the file sent, not handed on) is closed, so that the test fails rather than waits.
        AoAbrir(Function(f) TypeOf f Is JShowFile, Sub(f) f.Close(),
                Sub() AoAbrir(Function(f) TypeOf f Is JEscolherDadosP105, Sub(f) Descendentes(f).OfType(Of Button)().First(Function(b) b.Name = "BtImprimir").PerformClick(), Sub() texto = Impresso.TextoDe(botao)))
        Return texto
    End Function

    ''' <summary>P105 prints the module timetable that the cronograma screen left in the session (subject, teacher, modules).</summary>
    <Fact>
    Public Sub P105_imprime_o_cronograma_que_o_ecra_deixou_na_sessao()
        Dim rp = SessionHelper.GetFromSession().ReportProfissional
        Dim antes = Tuple.Create(rp.Reporting_Cronograma_ListaModulos, rp.Reporting_Cronograma_Nome_Docente, rp.Reporting_Cronograma_Nome_Disciplina)
        rp.Reporting_Cronograma_ListaModulos = New List(Of InovarProfissionalDAL.DALDTOs.DTOCronogramaModulo) From {
            New InovarProfissionalDAL.DALDTOs.DTOCronogramaModulo With {.Numero_Ordem = 1, .Nome_Modulo = "Algoritmia Cronograma H6", .Tempos_Curriculares = 30, .Tempos_Leccionados = 12, .Tempos_Faltam = 18}}
        rp.Reporting_Cronograma_Nome_Docente = "Teodoro Docente H6"
        rp.Reporting_Cronograma_Nome_Disciplina = "Programação H6"
        Try
            Assert.Contains("Algoritmia Cronograma H6", Mostrado(GetType(P105)))
        Finally
            rp.Reporting_Cronograma_ListaModulos = antes.Item1
            rp.Reporting_Cronograma_Nome_Docente = antes.Item2
            rp.Reporting_Cronograma_Nome_Disciplina = antes.Item3
        End Try
    End Sub

    ''' <summary>P084's record, with the course's subject ticked in its dialog, holds the student and the subject's grade.</summary>
    <Fact>
    Public Sub P084_imprime_o_registo_com_a_disciplina_escolhida()
        ComNotaDeHoje(Sub()
                          Dim texto = Imprime(GetType(P084), "JConfigurarP084",
                                              Sub(f) Descendentes(f).OfType(Of DataGridView)().First(Function(g) g.Name = "DGDisciplina").Rows.Cast(Of DataGridViewRow)().ToList().ForEach(Sub(r) r.Cells(1).Value = True))
                          Assert.Contains("Programação H6", texto)
                          Assert.Contains(AlunoNaTurma.Nome, texto)
                      End Sub)
    End Sub

    ''' <summary>The dialog answered with its defaults: the fixture's bare class has none of the rows (or choices) the report needs, a warning and no file.</summary>
    <Theory>
    <InlineData(GetType(P083), "JEscolherCargo", "Não indicou a Data.")>
    <InlineData(GetType(P084), "JConfigurarP084", "Não indicou nenhuma disciplina")>
    <InlineData(GetType(P105), "JEscolherDadosP105", "Não selecionou a disciplina.")>
    <InlineData(GetType(P084b), "JConfigurarP084b", "Não existem dados para imprimir.")>
    <InlineData(GetType(P091), "JInsereData_Profissional", "Não existem dados para imprimir")>
    <InlineData(GetType(P092), "JEscolherProfessorProfissional", "Docente inválido.")>
    <InlineData(GetType(P093), "JEscolherDadosP093", "Não existem registos para imprimir.")>
    <InlineData(GetType(P093a), "JEscolherDadosP093", "Não existem dados para imprimir.")>
    <InlineData(GetType(P101), "JEscolherIntervaloDatasProfissional", "Não existem dados para imprimir")>
    <InlineData(GetType(P105A), "JEscolherDadosP105", "Não existem dados")>
    <InlineData(GetType(P105B), "JEscolherDadosP105", "Não existem dados")>
    <InlineData(GetType(P107), "JInsereData_Profissional", "Não existem dados para imprimir.")>
    <InlineData(GetType(P119), "JEscolherDadosP119", "Não indicou nenhum Curso.")>
    <InlineData(GetType(PExcelNotas), "JEscolherIntervaloDatasProfissional", "Não existem notas para o intervalo de datas indicado")>
    Public Sub Dialogo_com_as_escolhas_por_omissao_avisa(tipo As Type, dialogo As String, aviso As String)
        Dim texto = Imprime(tipo, dialogo, espera:=4)
        Assert.Contains("Nothing printed", texto)
        Assert.Contains("MyOwnMessageBox: " & aviso, texto)
    End Sub

    ''' <summary>P111's dialog with the selected student ticked still needs the subject chosen on the screen.</summary>
    <Fact>
    Public Sub P111_sem_disciplina_escolhida_avisa()
        Dim texto = Imprime(GetType(P111), "JEscolherAluno_Todos_SeleccionadoProfissional", Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "CkbAlunoSeleccionado").Checked = True, 4)
        Assert.Contains("MyOwnMessageBox: Não indicou a disciplina.", texto)
    End Sub

    ''' <summary>Without a class chosen, the class reports warn before any dialog and print nothing.</summary>
    <Theory>
    <InlineData(GetType(P091), "Não selecionou a turma.")>
    <InlineData(GetType(P092), "Não indicou a turma.")>
    <InlineData(GetType(PExcelMediasAproveitamento), "Não selecionou a turma.")>
    <InlineData(GetType(P135aWH), "Não selecionou a turma.")>
    Public Sub Sem_turma_avisa(tipo As Type, aviso As String)
        SessionHelper.GetFromSession().Report.FK_Turma = 0
        Dim b = JanelaPrincipal.NovoBotao(tipo)
        Assert.StartsWith(aviso, AvisoDe(Sub() b.Print(False)))
    End Sub

    ''' <summary>ComNotaDeHoje with a two-period lesson of the course's module given today by a teacher; the rows go at the end.</summary>
    Private Shared Sub ComAulaDeHoje(acao As Action)
        Dim limpa = Sub()
                        Executa("DELETE FROM profissional.professorsumario WHERE pk_professorsumario = 86002")
                        Executa("DELETE FROM professor WHERE pk_professor = 86002")
                    End Sub
        ComNotaDeHoje(Sub()
                          limpa()
                          Try
                              Executa("INSERT INTO professor (pk_professor, nome) VALUES (86002, 'Gervásio Formador H6')")
                              Executa("INSERT INTO profissional.professorsumario (pk_professorsumario, datasumario, fk_distribuicaomodulo, fk_ofertaturno, fk_turma, fk_professor, numerotempos, sumario, numerolicao, horainicio, horafim) " &
                                      "VALUES (86002, @p0, 86001, 86001, @p1, 86002, 2, 'Sumário H6', 1, '08:30', '10:00')", Date.Today, AlunoNaTurma.Id)
                              acao()
                          Finally
                              limpa()
                          End Try
                      End Sub)
    End Sub

    ''' <summary>The format dialog answered by ticking PDF (which prints at once).</summary>
    Private Shared ReadOnly EmPdf As Action(Of Form) = Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "CkbPDF").Checked = True

    ''' <summary>P102's attendance control (PDF): the subject's teacher with the lesson given this term.</summary>
    <Fact>
    Public Sub P102_imprime_o_formador_com_as_aulas_do_periodo()
        ComAulaDeHoje(Sub()
                          Dim texto = Imprime(GetType(P102), "JEscolherTipoRelatorioProfissional", EmPdf)
                          Assert.Contains("Programação H6", texto)
                          Assert.Contains("Gervásio Formador H6", texto)
                      End Sub)
    End Sub

    ''' <summary>P120's list of the year's classes (PDF): the fixture's class with its course.</summary>
    <Fact>
    Public Sub P120_lista_a_turma_com_o_seu_curso()
        ComNotaDeHoje(Sub() Assert.Contains("Curso Técnico H6", Imprime(GetType(P120), "JEscolherTipoRelatorioProfissional", EmPdf)))
    End Sub

    ''' <summary>P116's execution map, the class in the course's first slot (as the course screen leaves the three years): the student's periods of the subject.</summary>
    <Fact>
    Public Sub P116_imprime_os_tempos_do_aluno_na_disciplina()
        Dim sessao = SessionHelper.GetFromSession()
        Dim rp = sessao.ReportProfissional
        Dim antes = Tuple.Create(rp.Cursos_IDTurma1, rp.Cursos_AnoLectivo1, rp.Cursos_AnoLectivo2, rp.Cursos_AnoLectivo3)
        Dim ano = sessao.AnoLectivoProfissional.AnoLectivoInteiro
        rp.Cursos_IDTurma1 = AlunoNaTurma.Id
        rp.Cursos_AnoLectivo1 = ano & "/" & (ano + 1)
        rp.Cursos_AnoLectivo2 = (ano + 1) & "/" & (ano + 2)
        rp.Cursos_AnoLectivo3 = (ano + 2) & "/" & (ano + 3)
        Try
            ComAulaDeHoje(Sub()
                              Dim texto = Imprime(GetType(P116), "JEscolherIntervaloDatasProfissional")
                              Assert.Contains("Programação H6", texto)
                              Assert.Matches("Quit(é|\\u233\?)ria\s+Turma\s+Teste", texto)
                          End Sub)
        Finally
            rp.Cursos_IDTurma1 = antes.Item1
            rp.Cursos_AnoLectivo1 = antes.Item2
            rp.Cursos_AnoLectivo2 = antes.Item3
            rp.Cursos_AnoLectivo3 = antes.Item4
        End Try
    End Sub

    ''' <summary>P121, with the course chosen in its dialog: the active make-up season's exam of the course's module with its teacher.</summary>
    <Fact>
    Public Sub P121_imprime_a_prova_do_curso_escolhido()
        Dim limpa = Sub()
                        Executa("DELETE FROM profissional.calendarioepocarecuperacao WHERE pk_calendarioepocarecuperacao = 86001")
                        Executa("DELETE FROM profissional.provarecuperacao WHERE pk_provarecuperacao = 86001")
                        Executa("DELETE FROM profissional.epocarecuperacao WHERE pk_epocarecuperacao = 86001")
                    End Sub
        ComAulaDeHoje(Sub()
                          limpa()
                          Try
                              Executa("INSERT INTO profissional.epocarecuperacao (pk_epocarecuperacao, anolectivo, designacao, activa) VALUES (86001, @p0, 'Época H6', TRUE)", AlunoNaTurma.Ano)
                              Executa("INSERT INTO profissional.provarecuperacao (pk_provarecuperacao, fk_epocarecuperacao, fk_linhamatriculamodulo, fk_professor) VALUES (86001, 86001, 86001, 86002)")
                              Executa("INSERT INTO profissional.calendarioepocarecuperacao (pk_calendarioepocarecuperacao, fk_epocarecuperacao, fk_disciplina, fk_modulo, dataprova, horaprova, salaprova, fk_professor) " &
                                      "VALUES (86001, 86001, 86001, 86001, @p0, '10:00', 'Sala H6', 86002)", Date.Today)
                              Dim texto = Imprime(GetType(P121), "JEscolherDadosP121", Sub(f) Descendentes(f).OfType(Of ComboBox)().First(Function(c) c.Name = "cmbCurso").SelectedValue = 86001)
                              Assert.Contains("Algoritmia H6", texto)
                              Assert.Contains("Gervásio Formador H6", texto)
                          Finally
                              limpa()
                          End Try
                      End Sub)
    End Sub

End Class
