Imports System.Windows.Forms

''' <summary>
''' EB054 (summaries of a teacher's roles), the professional minutes P050 and P050b and the professional class's list of
''' teachers P007: made as the start makes them, they print the rows each test adds for the fixture's class.
''' </summary>
Public Class BotoesEB054P007P050Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private Const Id As Integer = AlunoNaTurma.Id, K As Integer = 71000
    Private Const Docente As String = "Ermelinda Docente J1", Secretario As String = "Bartolomeu Secretário J1", Disciplina As String = "Mecatrónica J1"
    Private Shared ReadOnly Tabelas As String() = {"professorsumario", "ofertaturno", "ofertacurricular", "distribuicaocurricular", "matrizcurricular", "disciplina",
        "equipapedagogicaacta", "equipapedagogicaactasturma", "equipapedagogicaactaordemtrabalhos"}

    Public Sub New()
        ' The school year's terms, as the module's loading puts them in the session (the dialogs' date limits).
        Vars.Variaveis.CarregaAnoLectivo()
        Apaga()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Apaga()
        Dim sessao = SessionHelper.GetFromSession()
        sessao.Report.FK_Professor = 0
        sessao.Report.Professores.Remove(K)
        sessao.ReportProfissional.Reporting_Actas_IDActaSeleccionadaDT = 0
        sessao.ReportProfissional.Reporting_Actas_ActaDireccaoTurmaCanUseWord = False
        _turma.Dispose()
    End Sub

    Private Shared Sub Apaga()
        For Each t In Tabelas
            Executa($"DELETE FROM profissional.{t} WHERE pk_{t} = @p0", K)
        Next
        Executa("DELETE FROM sumarioactividadenaolectiva WHERE pk_sumarioactividadenaolectiva = @p0", K)
        Executa("DELETE FROM professoractividadenaolectiva WHERE fk_professor = @p0", K)
        Executa("DELETE FROM actividadenaolectiva WHERE pk_actividadenaolectiva IN (@p0, @p0 + 1)", K)
        Executa("DELETE FROM professor WHERE pk_professor IN (@p0, @p0 + 1)", K)
        Executa("DELETE FROM dadosextraturma WHERE fk_turma = @p0", Id)
        Executa("DELETE FROM escolacontextoempresarial WHERE nome = 'J1'")
    End Sub

    Private Shared Sub Professores()
        Executa("INSERT INTO professor (pk_professor, nome, nif) VALUES (@p0, @p1, 271000000), (@p0 + 1, @p2, 271000001)", K, Docente, Secretario)
    End Sub

    ''' <summary>A subject offered to the professional class, with a lesson of the teacher summarised in it.</summary>
    Private Shared Sub Aula()
        Executa("INSERT INTO profissional.disciplina (pk_disciplina, nomeextenso, sigla) VALUES (@p0, @p1, 'MJ')", K, Disciplina)
        Executa("INSERT INTO profissional.matrizcurricular (pk_matrizcurricular, fk_disciplina, ordem, cargahoraria) VALUES (@p0, @p0, 1, 100)", K)
        Executa("INSERT INTO profissional.distribuicaocurricular (pk_distribuicaocurricular, ano, fk_matrizcurricular, cargahoraria) VALUES (@p0, 1, @p0, 100)", K)
        Executa("INSERT INTO profissional.ofertacurricular (pk_ofertacurricular, fk_distribuicaocurricular, fk_turma) VALUES (@p0, @p0, @p1)", K, Id)
        Executa("INSERT INTO profissional.ofertaturno (pk_ofertaturno, fk_ofertacurricular, designacao) VALUES (@p0, @p0, 'Turno')", K)
        Executa("INSERT INTO profissional.professorsumario (pk_professorsumario, datasumario, fk_ofertaturno, fk_turma, fk_professor, numerotempos, sumario, numerolicao, horainicio, horafim) " &
                "VALUES (@p0, '2026-10-07', @p0, @p1, @p0, 2, 'Sumário J1', 1, '08:30', '10:00')", K, Id)
    End Sub

    ''' <summary>A dialog answered by clicking its button of the name.</summary>
    Private Shared Function Clica(nome As String) As Action(Of Form)
        Return Sub(f) Descendentes(f).OfType(Of Button)().First(Function(b) b.Name = nome).PerformClick()
    End Function

    ''' <summary>
    ''' The session's teacher holds two roles in the year (Coordenação J1, Tutoria J1) and summarised, on the date given, a meeting
    ''' of the first (faltou: the teacher missed it).
    ''' </summary>
    Private Shared Sub Cargos(data As Date, Optional faltou As Boolean = False)
        Professores()
        Executa("INSERT INTO actividadenaolectiva (pk_actividadenaolectiva, descricao) VALUES (@p0, 'Coordenação J1'), (@p0 + 1, 'Tutoria J1')", K)
        Executa("INSERT INTO professoractividadenaolectiva (fk_professor, fk_actividadenaolectiva, anolectivo) VALUES (@p0, @p0, @p1), (@p0, @p0 + 1, @p1)", K, AlunoNaTurma.Ano)
        Executa("INSERT INTO sumarioactividadenaolectiva (pk_sumarioactividadenaolectiva, fk_professor, fk_actividadenaolectiva, data, horainicio, horatermo, numero, sumario, faltou) " &
                "VALUES (@p0, @p0, @p0, @p1, '14:00', '15:00', 3, 'Reunião de coordenação J1', @p2)", K, data, faltou)
        SessionHelper.GetFromSession().Report.FK_Professor = K
    End Sub

    ''' <summary>The dialog's dates (14 Sep to 15 Dec 2026), then the role of the text and the radio buttons named.</summary>
    Private Shared Function Opcoes(cargo As String, ParamArray radios As String()) As Action(Of Form)
        Return Sub(f)
                   For Each d In Descendentes(f).OfType(Of DateTimePicker)()
                       d.Value = If(d.Name.IndexOf("inicio", StringComparison.OrdinalIgnoreCase) >= 0, #9/14/2026#, #12/15/2026#)
                   Next
                   Dim cb = Descendentes(f).OfType(Of ComboBox)().First(Function(c) c.Name = "cmbCargo")
                   cb.SelectedIndex = Enumerable.Range(0, cb.Items.Count).First(Function(n) cb.GetItemText(cb.Items(n)) = cargo)
                   For Each r In Descendentes(f).OfType(Of RadioButton)().Where(Function(x) radios.Contains(x.Name))
                       r.Checked = True
                   Next
               End Sub
    End Function

    ''' <summary>EB054 prints the summaries of the non-teaching activities of the session's teacher in the dates chosen.</summary>
    <Fact>
    Public Sub EB054_imprime_os_sumarios_dos_cargos_do_docente()
        Cargos(#10/6/2026#)
        BotoesEB003AteEB050Tests.ImprimeCom(GetType(EB054), "Reunião de coordenação J1", Opcoes("<Todos os Cargos>"))
    End Sub

    ''' <summary>With the absences and the hours asked, the summary shows that the teacher missed it and its start and end.</summary>
    <Fact>
    Public Sub EB054_com_faltas_e_horas_imprime_a_falta_e_o_intervalo()
        Cargos(#10/6/2026#, True)
        Dim avisos As String = Nothing
        Dim texto = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB054)), avisos, Opcoes("Coordenação J1", "rbtnSim", "rbtInicioTermo"))
        Assert.True(texto IsNot Nothing, avisos)
        Assert.Contains("EB054Faltas", texto)
        Assert.Contains("Faltas", texto)
        Assert.Contains("Sim 3 14:00 - 15:00 Reunião de coordenação J1", texto)
    End Sub

    ''' <summary>A summary of another role than the one chosen, or out of the dates chosen, is not printed: the report says there is nothing.</summary>
    <Theory>
    <InlineData("Tutoria J1", "2026-10-06")>
    <InlineData("<Todos os Cargos>", "2026-12-16")>
    Public Sub EB054_sem_sumarios_do_cargo_nas_datas_avisa(cargo As String, data As String)
        Cargos(Date.Parse(data, Globalization.CultureInfo.InvariantCulture))
        Dim avisos As String = Nothing
        Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB054)), avisos, Opcoes(cargo)))
        Assert.Contains("Não existem registos para imprimir", avisos)
    End Sub

    ''' <summary>
    ''' A minute of the class council of the fixture's class, with its text and agenda, chaired and written by the second teacher,
    ''' chosen in the session; the class's terms (the minute names the term of its date) in its extra data of both applications.
    ''' </summary>
    Private Shared Sub Ata()
        Professores()
        Aula()
        Executa("INSERT INTO profissional.equipapedagogicaacta (pk_equipapedagogicaacta, acta, data, fk_presidente, fk_secretario, hora, numero) VALUES (@p0, 'Assuntos tratados J1', '2026-10-20', @p0 + 1, @p0 + 1, '14:30', 2)", K)
        Executa("INSERT INTO profissional.equipapedagogicaactasturma (pk_equipapedagogicaactasturma, fk_equipapedagogicaactas, fk_turma) VALUES (@p0, @p0, @p1)", K, Id)
        Executa("INSERT INTO profissional.equipapedagogicaactaordemtrabalhos (pk_equipapedagogicaactaordemtrabalhos, fk_equipapedagogicaacta, numero, descricao) VALUES (@p0, @p0, 1, 'Ponto J1')", K)
        Dim termos As New InovarDal.DataStructRegular.ConfigTurmaAvaliacao With {
            .Inicio1P = #9/14/2026#, .Fim1P = #12/18/2026#, .Inicio2P = #1/4/2027#, .Fim2P = #3/26/2027#, .Inicio3P = #4/12/2027#, .Fim3P = #6/30/2027#}
        Call New InovarServices.DadosExtraTurmaService().Set(Id, termos)
        Call New InovarServices.DadosExtraTurmaProfissionalService().Set(Id, termos)
        SessionHelper.GetFromSession().ReportProfissional.Reporting_Actas_IDActaSeleccionadaDT = K
    End Sub

    ''' <summary>P050 and P050b print the minute chosen in the session (its text, agenda and chair) with the teachers of the class's subjects.</summary>
    <Theory>
    <InlineData(GetType(P050))>
    <InlineData(GetType(P050b))>
    Public Sub Ata_do_conselho_de_turma_imprime_a_ata_escolhida(tipo As Type)
        Ata()
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(tipo), GetType(JEscolherDadosP050))
        Assert.Contains(Docente, texto)
        Assert.Contains(Secretario, texto)
        Assert.Contains("Assuntos tratados J1", texto)
        Assert.Contains("Ponto J1", texto)
    End Sub

    ''' <summary>The minute's options: the text on a page of its own, or a Word file; the minute and its teachers are printed either way.</summary>
    <Theory>
    <InlineData(GetType(P050), "chkNovaFolha")>
    <InlineData(GetType(P050b), "chkNovaFolha")>
    <InlineData(GetType(P050), "chkWord")>
    <InlineData(GetType(P050b), "chkWord")>
    Public Sub Ata_com_opcao_imprime_a_ata_e_os_docentes(tipo As Type, opcao As String)
        Ata()
        SessionHelper.GetFromSession().ReportProfissional.Reporting_Actas_ActaDireccaoTurmaCanUseWord = True
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(tipo), GetType(JEscolherDadosP050), Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = opcao).Checked = True)
        Assert.Contains(Docente, texto)
        Assert.Contains("Assuntos tratados J1", texto)
        If opcao = "chkWord" Then Assert.StartsWith("{\rtf", texto)
    End Sub

    ''' <summary>With the class's subjects unticked in the dialog, the minute lists its chair and secretary but none of the subjects' teachers.</summary>
    <Theory>
    <InlineData(GetType(P050))>
    <InlineData(GetType(P050b))>
    Public Sub Ata_sem_disciplinas_escolhidas_nao_lista_os_docentes(tipo As Type)
        Ata()
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(tipo), GetType(JEscolherDadosP050),
                                                 Sub(f)
                                                     Dim todas = Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "CheckBox1")
                                                     todas.Checked = True
                                                     todas.Checked = False
                                                 End Sub)
        Assert.Contains(Secretario, texto)
        Assert.DoesNotContain(Docente, texto)
    End Sub

    ''' <summary>Without a minute chosen in the session, the print warns and makes no file.</summary>
    <Theory>
    <InlineData(GetType(P050))>
    <InlineData(GetType(P050b))>
    Public Sub Ata_nao_escolhida_avisa(tipo As Type)
        Dim botao = BotoesProfissionalP002AteP048Tests.Botao(tipo)
        Dim aviso = AvisoDe(Sub() AoAbrir(Function(f) TypeOf f Is JEscolherDadosP050, Clica("BtImprimir"), Sub() botao.Print(False)))
        Assert.Equal("Não selecionou a ata para impressão.", aviso)
        Assert.Null(botao.PDF)
    End Sub

    ''' <summary>
    ''' P007 asks whether to print the contacts: either answer prints the class's teachers with their subject and the class
    ''' director, and only "Sim" the teachers' contacts; a school of the business context names the director "Orientador(a) Educativo(a)".
    ''' </summary>
    <Theory>
    <InlineData("BtSim", False, "Diretor(a) de Turma:")>
    <InlineData("BtNao", True, "Orientador(a) Educativo(a):")>
    Public Sub P007_imprime_os_professores_da_turma(resposta As String, contextoEmpresarial As Boolean, titulo As String)
        Professores()
        Aula()
        Executa("UPDATE professor SET email = 'ermelinda.j1@escola.pt', telefone = '912710000' WHERE pk_professor = @p0", K)
        Executa("UPDATE profissional.turma SET fk_professordirectorturma = @p0 + 1 WHERE pk_turma = @p1", K, Id)
        If contextoEmpresarial Then Executa("INSERT INTO escolacontextoempresarial (nif, nome) VALUES (@p0, 'J1')", ApplicationHelper.GetFromApplication().Escola_Profissional.NIF)
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P007)), GetType(MyYesOrNoMessageBox), Clica(resposta))
        Assert.Contains(Docente, texto)
        Assert.Contains(Disciplina, texto)
        Assert.Contains(titulo, texto)
        Assert.Contains(Secretario, texto)
        ' Two lesson times of 50 minutes (the module's default from 2012 on).
        Assert.Contains("1,67", texto)
        Assert.Equal(resposta = "BtSim", texto.Contains("ermelinda.j1@escola.pt"))
    End Sub

End Class
