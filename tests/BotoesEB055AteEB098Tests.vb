Imports System.Windows.Forms
Imports InovarMais.Core.Bus

''' <summary>
''' The report buttons EB055 to EB098: each prints, through its own code and the answer its dialog gets, a file that
''' holds the rows the test inserted for the student of the fixture (AlunoNaTurma). Rows use ids 92000-92999.
''' </summary>
Public Class BotoesEB055AteEB098Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private Const Professor As Integer = 92001, Disciplina As Integer = 92001
    Private Const NomeProfessor As String = "Docente T2 Teste"

    Public Sub New()
        ' The school year of the session with its terms, as the start loads it.
        Vars.Variaveis.CarregaAnoLectivo()
        Vars.Variaveis.CarregaAnoLectivoProfissional()
        Limpa()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
        _turma.Dispose()
    End Sub

    Private Shared Sub Limpa()
        For Each t In {"faltaaluno pk_faltaaluno", "atividadeextra_aluno fk_atividadeextra", "atividadeextra pk_atividadeextra", "apoioindividualaluno pk_apoioindividualaluno", "faltaapoio fk_sumarioapoio", "sumarioapoio pk_sumarioapoio", "apoioindividual pk_apoioindividual", "sumario pk_sumario", "horario pk_horario", "ligacaoprofessorturma fk_professor", "professor pk_professor", "disciplina pk_disciplina"}
            Dim partes = t.Split(" "c)
            Executa($"DELETE FROM {partes(0)} WHERE {partes(1)} BETWEEN 92000 AND 92999")
        Next
    End Sub

    ''' <summary>
    ''' Prints without sending and returns the text of the file handed to the bus. Each dialog that opens gets the
    ''' answer (dates of the school year, then its print button, after the test's own settings); a warning fails the test.
    ''' Work that runs in the background is waited for.
    ''' </summary>
    Private Shared Function Imprime(botao As IAmReportButton, Optional ajusta As Action(Of Form) = Nothing) As String
        Dim aviso As String = Nothing
        Dim impresso = Corre(botao, ajusta, aviso)
        Assert.True(aviso Is Nothing, aviso)
        Assert.NotNull(impresso.Ficheiro)
        Return If(impresso.Extensao = ".pdf", Impresso.TextoDoPdf(impresso.Ficheiro), Text.Encoding.UTF8.GetString(impresso.Ficheiro))
    End Function

    ''' <summary>Runs the click as Imprime does; the warning shown, if any, comes back in aviso.</summary>
    Private Shared Function Corre(botao As IAmReportButton, ajusta As Action(Of Form), ByRef aviso As String) As Impresso
        Dim impresso As New Impresso()
        Dim avisado As String = Nothing
        Dim vistas As New HashSet(Of Form)
        Dim voltas = 0, semJanelas = 0, devolveu = False
        MessageBus.Instance.Register(impresso)
        Try
            Using relogio As New Timer With {.Interval = 50}
                AddHandler relogio.Tick,
                    Sub()
                        voltas += 1
                        Dim abertas = Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                        ' Under Mono a modal loop whose dialog was closed and disposed in its own click handler waits for a quit message.
                        semJanelas = If(abertas.Count = 0 AndAlso Not devolveu, semJanelas + 1, 0)
                        If semJanelas = 100 Then Throw New LacoModalPreso()
                        For Each f In abertas
                            Dim janela = f
                            If avisado IsNot Nothing OrElse voltas > 600 Then
                                ' After a warning, or when stuck, the windows left open are closed and the asserts tell.
                                janela.DialogResult = DialogResult.Cancel
                                janela.Hide()
                            ElseIf vistas.Add(f) Then
                                ' A timer of its own for each window: a busy timer does not tick in the modal loops its handler opens.
                                Dim vez As New Timer With {.Interval = 10}
                                AddHandler vez.Tick,
                                    Sub()
                                        vez.Stop()
                                        vez.Dispose()
                                        Try
                                            Responde(janela, ajusta, avisado)
                                        Catch ex As Exception
                                            avisado = ex.ToString()
                                        End Try
                                    End Sub
                                vez.Start()
                            End If
                        Next
                    End Sub
                relogio.Start()
                botao.Print(False)
                devolveu = True
                Aguarda(30, Function() impresso.Ficheiro IsNot Nothing OrElse avisado IsNot Nothing)
            End Using
        Finally
            MessageBus.Instance.Unregister(impresso)
        End Try
        aviso = avisado
        Return impresso
    End Function

    ''' <summary>Raised in the waiting loop when a dialog closed and its modal loop did not end.</summary>
    Private Class LacoModalPreso
        Inherits Exception
        Public Sub New()
            MyBase.New("The dialog closed without printing and its modal loop did not end.")
        End Sub
    End Class

    Private Shared Sub Responde(janela As Form, ajusta As Action(Of Form), ByRef aviso As String)
        If janela.IsDisposed Then Return
        If janela.Text = MyMsg.SUBJECT Then
            aviso = Descendentes(janela).OfType(Of TextBox)().First().Text
            janela.Close()
            Return
        End If
        For Each d In Descendentes(janela).OfType(Of DateTimePicker)()
            d.Value = If(d.Name.IndexOf("inicio", StringComparison.OrdinalIgnoreCase) >= 0, #9/14/2026#, #12/15/2026#)
        Next
        ' A choice between options left open (yes/no, ...) gets its first option.
        For Each grupo In Descendentes(janela).OfType(Of RadioButton)().GroupBy(Function(r) r.Parent).Where(Function(g) g.Count() > 1 AndAlso Not g.Any(Function(r) r.Checked))
            grupo.First().Checked = True
        Next
        ajusta?.Invoke(janela)
        Dim botaoImprime = Descendentes(janela).OfType(Of Button)().FirstOrDefault(Function(b) b.Name = "btnSave" OrElse b.Name = "btImprimir")
        If botaoImprime Is Nothing Then janela.Close() Else botaoImprime.PerformClick()
    End Sub

    ''' <summary>A support lesson of the teacher in the subject (group "G1") on 1 Oct 2026, with the student absent.</summary>
    Private Shared Sub SumarioDeApoioComFalta()
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, @p1, 1)", Professor, NomeProfessor)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso) VALUES (@p0, 'Apoio T2', 'Apoio T2')", Disciplina)
        Executa("INSERT INTO apoioindividual (pk_apoioindividual, fk_professor, anolectivo, fk_disciplina, grupo) VALUES (@p0, @p1, @p2, @p3, 'G1')", 92001, Professor, AlunoNaTurma.Ano, Disciplina)
        Executa("INSERT INTO sumarioapoio (pk_sumarioapoio, fk_professor, fk_disciplina, grupo, data, horainicio, horatermo, numero, sumario) VALUES (@p0, @p1, @p2, 'G1', '2026-10-01', '10:00', '10:50', 1, 'Frações T2')", 92001, Professor, Disciplina)
        Executa("INSERT INTO faltaapoio (fk_sumarioapoio, fk_matricula) VALUES (@p0, @p1)", 92001, AlunoNaTurma.Id)
        Executa("INSERT INTO apoioindividualaluno (pk_apoioindividualaluno, fk_apoioindividual, fk_matricula) VALUES (@p0, @p0, @p1)", 92001, AlunoNaTurma.Id)
    End Sub

    ''' <summary>The support group chosen in the session: teacher, subject and group.</summary>
    Private Shared Sub EscolheGrupoDeApoio()
        Dim r = SessionHelper.GetFromSession().Report
        r.FK_Professor = Professor : r.Nome_Professor = NomeProfessor
        r.FK_Disciplina = Disciplina : r.Reporting_Nome_Disciplina = "Apoio T2" : r.Reporting_Nome_Grupo_Apoio = "G1"
    End Sub

    <Theory>
    <InlineData(GetType(EB055))>
    <InlineData(GetType(EB055P))>
    <InlineData(GetType(EB082))>
    Public Sub Aulas_de_apoio_do_docente_e_disciplina_imprimem_a_falta_do_aluno(tipo As Type)
        SumarioDeApoioComFalta()
        EscolheGrupoDeApoio()

        Assert.Contains(AlunoNaTurma.Nome, Imprime(JanelaPrincipal.NovoBotao(tipo)))
    End Sub

    <Theory>
    <InlineData(GetType(EB055a))>
    <InlineData(GetType(EB055Pa))>
    Public Sub Sumarios_de_apoio_de_todos_os_docentes_imprimem_a_falta_do_aluno(tipo As Type)
        SumarioDeApoioComFalta()

        Dim texto = Imprime(JanelaPrincipal.NovoBotao(tipo))

        Assert.Contains(NomeProfessor, texto)
        Assert.Contains(AlunoNaTurma.Nome, texto)
    End Sub

    ''' <summary>Answers "No" to the abbreviated name: the list prints the student's full name.</summary>
    Private Shared Sub NomeCompleto(dialogo As Form)
        For Each painel In Descendentes(dialogo).OfType(Of PreImpressao_NomeAbreviado)()
            Descendentes(painel).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbtnNao").Checked = True
        Next
    End Sub

    <Theory>
    <InlineData(GetType(EB058))>
    <InlineData(GetType(EB058b))>
    <InlineData(GetType(EB058c))>
    <InlineData(GetType(EB058e))>
    <InlineData(GetType(EB084))>
    Public Sub Lista_da_turma_imprime_o_aluno(tipo As Type)
        Assert.Contains(AlunoNaTurma.Nome, Imprime(JanelaPrincipal.NovoBotao(tipo), AddressOf NomeCompleto))
    End Sub

    <Theory>
    <InlineData(GetType(EB087))>
    <InlineData(GetType(EB056))>
    <InlineData(GetType(EB056Ex))>
    <InlineData(GetType(EB056b))>
    <InlineData(GetType(EB056d))>
    <InlineData(GetType(EB061))>
    <InlineData(GetType(EB077))>
    Public Sub Relatorio_do_aluno_imprime_o_seu_nome(tipo As Type)
        Assert.Contains(AlunoNaTurma.Nome, Imprime(JanelaPrincipal.NovoBotao(tipo), AddressOf NomeCompleto))
    End Sub

    ''' <summary>With the process number chosen in the dialog, the student's sheet prints the process number.</summary>
    <Fact>
    Public Sub EB056Ex_com_numero_de_processo_imprime_o_processo()
        Assert.Contains("94017", Imprime(JanelaPrincipal.NovoBotao(GetType(EB056Ex)), Sub(f) Descendentes(f).OfType(Of RadioButton)().Where(Function(r) r.Name = "rbtnProcesso").ToList().ForEach(Sub(r) r.Checked = True)))
    End Sub

    ''' <summary>The interim reports of the class: the school year has the interim end date of its terms set.</summary>
    <Theory>
    <InlineData(GetType(EB056a), "Quitéria Turma Teste")>
    <InlineData(GetType(EB056c), "Quitéria Turma Teste")>
    <InlineData(GetType(EB060a), "Quitéria Turma Teste")>
    <InlineData(GetType(EB060C), "Quitéria Turma Teste")>
    <InlineData(GetType(EB061a), "Quitéria Turma Teste")>
    <InlineData(GetType(EB061Ex), "Quitéria Turma Teste")>
    Public Sub Relatorio_intercalar_imprime_o_aluno(tipo As Type, nome As String)
        Executa("UPDATE turma SET fk_escola = 1 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("UPDATE anolectivo SET p1datafimintercalar = '2026-11-02', p2datafimintercalar = '2027-02-15', p3datafimintercalar = '2027-05-10' WHERE ano = @p0", AlunoNaTurma.Ano)
        Try
            Assert.Contains(nome, Imprime(JanelaPrincipal.NovoBotao(tipo), AddressOf NomeCompleto))
        Finally
            Executa("UPDATE anolectivo SET p1datafimintercalar = NULL, p2datafimintercalar = NULL, p3datafimintercalar = NULL WHERE ano = @p0", AlunoNaTurma.Ano)
        End Try
    End Sub

    ''' <summary>A Tuesday lesson (day 2) of the teacher in the class, 10:00-10:50, with no summary written.</summary>
    Private Shared Sub AulaDaTurma()
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, @p1, 1)", Professor, NomeProfessor)
        Executa("INSERT INTO disciplina (pk_disciplina, nome, nomeextenso) VALUES (@p0, 'Aula T2', 'Aula T2')", Disciplina)
        Executa("INSERT INTO horario (pk_horario, dia, fk_disciplina, fk_professor, fk_turma, horainicio, horatermo) VALUES (@p0, '2026-10-06', @p1, @p2, @p3, '10:00', '10:50')", 92001, Disciplina, Professor, AlunoNaTurma.Id)
    End Sub

    ''' <summary>The summaries not written between the dates (EB096) or on the last date, a Tuesday (EB097): the teacher of the lesson.</summary>
    <Theory>
    <InlineData(GetType(EB096))>
    <InlineData(GetType(EB097))>
    Public Sub Sumarios_nao_elaborados_imprimem_o_docente(tipo As Type)
        AulaDaTurma()

        Assert.Contains(NomeProfessor, Imprime(JanelaPrincipal.NovoBotao(tipo)))
    End Sub

    ''' <summary>The summaries not written by the teacher of the class chosen in the dialog: his lesson.</summary>
    <Fact>
    Public Sub EB098_imprime_a_aula_do_docente_sem_sumario()
        AulaDaTurma()
        Executa("INSERT INTO ligacaoprofessorturma (fk_professor, fk_turma, fk_disciplina) VALUES (@p0, @p1, @p2)", Professor, AlunoNaTurma.Id, Disciplina)
        Dim docente = Sub(f As Form)
                          For Each c In Descendentes(f).OfType(Of ComboBox)().Where(Function(x) x.Name = "cmbDocente")
                              c.SelectedValue = Professor
                          Next
                      End Sub

        Assert.Contains("Aula T2", Imprime(JanelaPrincipal.NovoBotao(GetType(EB098)), docente))
    End Sub

    ''' <summary>The timetable of the teacher chosen in the session: his lesson in the class.</summary>
    <Fact>
    Public Sub EB067_Professor_imprime_a_aula_do_horario_do_docente()
        AulaDaTurma()
        Dim r = SessionHelper.GetFromSession().Report
        r.FK_Professor = Professor : r.Nome_Professor = NomeProfessor

        Assert.Contains("Aula T2", Imprime(JanelaPrincipal.NovoBotao(GetType(EB067_Professor))))
    End Sub

    ''' <summary>The hours taught in the class in the year: the teacher of the summary of 6 Oct 2026 (one lesson of 50 minutes).</summary>
    <Fact>
    Public Sub EB086_Telerik_imprime_as_horas_anuais_do_docente()
        AulaDaTurma()
        Executa("INSERT INTO sumario (pk_sumario, fk_horario, fk_professor, data, texto, numero) VALUES (@p0, @p0, @p1, '2026-10-06', 'Frações T2', 1)", 92001, Professor)

        Dim texto = Imprime(JanelaPrincipal.NovoBotao(GetType(EB086_Telerik)))

        Assert.Contains(NomeProfessor, texto)
        Assert.Contains("0,83", texto)
    End Sub

    ''' <summary>The absence maps of the class print each student under the program's short name (first and last).</summary>
    <Theory>
    <InlineData(GetType(EB079))>
    <InlineData(GetType(EB079A))>
    Public Sub Mapa_de_faltas_da_turma_imprime_o_aluno(tipo As Type)
        Assert.Contains("Quitéria Teste", Imprime(JanelaPrincipal.NovoBotao(tipo)))
    End Sub

    ''' <summary>The report cards of the student, with the options' first answers: his extra activity of the year among the subjects.</summary>
    <Theory>
    <InlineData(GetType(EB060))>
    <InlineData(GetType(EB060b))>
    <InlineData(GetType(EB060EX))>
    Public Sub Ficha_de_avaliacao_imprime_o_aluno_e_a_sua_atividade_extra(tipo As Type)
        Executa("INSERT INTO atividadeextra (pk_atividadeextra, nome, anoletivo) VALUES (@p0, 'Xadrez T2', @p1)", 92001, AlunoNaTurma.Ano)
        Executa("INSERT INTO atividadeextra_aluno (fk_atividadeextra, fk_aluno) VALUES (@p0, @p1)", 92001, AlunoNaTurma.Id)

        Dim texto = Imprime(JanelaPrincipal.NovoBotao(tipo))

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Xadrez T2", texto)
    End Sub

    ''' <summary>The daily hours of the class in at most 30 days (the dialog's limit): the student's row.</summary>
    <Fact>
    Public Sub EB088_imprime_as_horas_diarias_do_aluno()
        Dim trintaDias = Sub(f As Form)
                             For Each d In Descendentes(f).OfType(Of DateTimePicker)().Where(Function(x) x.Name = "DTPDataInicio")
                                 d.Value = #11/20/2026#
                             Next
                         End Sub

        Assert.Contains(AlunoNaTurma.Nome, Imprime(JanelaPrincipal.NovoBotao(GetType(EB088)), trintaDias))
    End Sub

    ''' <summary>The student cards of the class hold the students whose enrolment is active (situation 1).</summary>
    <Theory>
    <InlineData(GetType(EB081))>
    <InlineData(GetType(EB081_Acores))>
    Public Sub Cartoes_da_turma_imprimem_o_aluno_de_matricula_ativa(tipo As Type)
        Executa("UPDATE matricula SET fk_situacaodamatricula = 1 WHERE pk_matricula = @p0", AlunoNaTurma.Id)

        ' A card's narrow cell wraps the name: the student's process number (94017) identifies him.
        Assert.Contains("94017", Imprime(JanelaPrincipal.NovoBotao(tipo)))
    End Sub

    ''' <summary>The hours attended per month in the half-year the dialog chose: the student's row.</summary>
    <Fact>
    Public Sub EB092_imprime_as_horas_mensais_do_aluno()
        Assert.Contains(AlunoNaTurma.Nome, Imprime(JanelaPrincipal.NovoBotao(GetType(EB092))))
    End Sub

    ''' <summary>The daily hours of the class in a month the dialog offers: the student's row.</summary>
    <Fact>
    Public Sub EB085_imprime_as_horas_diarias_do_aluno_no_mes()
        Dim mes = Sub(f As Form)
                      Dim meses = Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = "cmbMes")
                      meses.SelectedIndex = meses.Items.Count - 1
                      NomeCompleto(f)
                  End Sub

        Assert.Contains(AlunoNaTurma.Nome, Imprime(JanelaPrincipal.NovoBotao(GetType(EB085)), mes))
    End Sub

    ''' <summary>The absences of each class of the year between the dates: the class of the student with his 37 absent lessons.</summary>
    <Fact>
    Public Sub EB089_imprime_as_faltas_da_turma_no_ano()
        Executa("INSERT INTO faltaaluno (pk_faltaaluno, fk_matricula, fk_disciplina, data, tempos, justificada) VALUES (@p0, @p1, 1, '2026-10-05', 37, false)", 92001, AlunoNaTurma.Id)

        Dim texto = Imprime(JanelaPrincipal.NovoBotao(GetType(EB089)))

        Assert.Contains("TT", texto)
        Assert.Contains("37", texto)
    End Sub

    <Fact>
    Public Sub EB076_imprime_o_atendimento_do_diretor_de_turma()
        Executa("INSERT INTO professor (pk_professor, nome, fk_escola) VALUES (@p0, @p1, 1)", Professor, NomeProfessor)
        Executa("UPDATE turma SET fk_escola = 1, fk_professordirectorturma = @p0, diaatendimento = 3, horaatendimento = '10:00' WHERE pk_turma = @p1", Professor, AlunoNaTurma.Id)

        Dim texto = Imprime(JanelaPrincipal.NovoBotao(GetType(EB076)))

        Assert.Contains(NomeProfessor, texto)
        Assert.Contains("Terça-feira", texto)
    End Sub

    ''' <summary>The checks before any dialog: the selection the report needs is missing, or the term is not the 3rd.</summary>
    <Theory>
    <InlineData(GetType(EB055), "Não selecionou o Docente.")>
    <InlineData(GetType(EB055P), "Não selecionou o Docente.")>
    <InlineData(GetType(EB082), "Não seleccionou o docente.")>
    <InlineData(GetType(EB058d), "O relatório só está disponível para o 3.º período.")>
    Public Sub Sem_a_selecao_que_o_relatorio_pede_avisa_e_nao_imprime(tipo As Type, aviso As String)
        Dim relatorio = JanelaPrincipal.NovoBotao(tipo)

        Assert.Contains(aviso, AvisoDe(Sub() relatorio.Print(False)))
        Assert.Null(relatorio.PDF)
    End Sub

    <Theory>
    <InlineData(GetType(EB058))>
    <InlineData(GetType(EB058b))>
    <InlineData(GetType(EB058e))>
    Public Sub Sem_turma_escolhida_avisa(tipo As Type)
        Dim r = SessionHelper.GetFromSession().Report
        r.FK_Turma = 0 : r.Turmas = New Dictionary(Of Integer, String)

        Assert.Equal("Não selecionou a turma.", AvisoDe(Sub() JanelaPrincipal.NovoBotao(tipo).Print(False)).Trim())
    End Sub

End Class
