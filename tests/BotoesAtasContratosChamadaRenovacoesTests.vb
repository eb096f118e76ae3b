Imports System.Windows.Forms

''' <summary>
''' The report buttons of the council minutes EB111/EB111b, training contract EB112, call sheets EB134/EB134a/EB134b,
''' enrolment renewals EB194): each through its own print path, with the rows the test inserts for the student of
''' AlunoNaTurma; then the rules and warnings these files hold.
''' </summary>
Public Class BotoesAtasContratosChamadaRenovacoesTests
    Implements IDisposable

    Private Const Id As Integer = 72001
    Private ReadOnly _turma As New AlunoNaTurma()
    Private ReadOnly _limpeza As New List(Of String)
    Private _inicio, _fim As Date

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim ano = SessionHelper.GetFromSession().AnoLectivo
        If _inicio <> Date.MinValue Then ano.Inicio1PGlobal = _inicio : ano.Fim3PGlobal = _fim
        ReportingHelper.PK_EquipaPedagogicaActa = 0
        For Each comando In Enumerable.Reverse(_limpeza)
            Executa(comando)
        Next
        _turma.Dispose()
    End Sub

    ''' <summary>Inserts a row; it goes again, by the key column and value given, when the test ends.</summary>
    Private Sub Linha(tabela As String, chave As String, colunas As String, ParamArray valores As Object())
        Executa($"DELETE FROM {tabela} WHERE {chave} = @p0", valores(0))
        Executa($"INSERT INTO {tabela} ({chave}, {colunas}) VALUES ({String.Join(", ", valores.Select(Function(v, i) "@p" & i))})", valores)
        _limpeza.Add($"DELETE FROM {tabela} WHERE {chave} = {valores(0)}")
    End Sub

    ''' <summary>The session's school year runs around today (the dialogs' dates must fall in it).</summary>
    Private Sub AnoEmCurso()
        Dim ano = SessionHelper.GetFromSession().AnoLectivo
        _inicio = ano.Inicio1PGlobal : _fim = ano.Fim3PGlobal
        ano.Inicio1PGlobal = Today.AddMonths(-3)
        ano.Fim3PGlobal = Today.AddMonths(6)
    End Sub

    ''' <summary>The text of the file the button (made as the start does) prints with the dialog answered; fails when none.</summary>
    Private Shared Function ImpressoDe(tipo As Type, Optional escolhe As Action(Of Form) = Nothing) As String
        Dim avisos As String = Nothing
        Dim impresso = BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), avisos, escolhe)
        Assert.True(impresso IsNot Nothing, $"{tipo.Name}: {avisos}")
        Return impresso
    End Function

    ''' <summary>A classmate (72001) of the fixture's student.</summary>
    Private Sub Colega()
        Linha("identaluno", "pk_identaluno", "nome, numeroprocesso", Id, "Bernardo Colega J2", 72001)
        Linha("matricula", "pk_matricula", "fk_aluno, fk_turma, numeroordemturma", Id, Id, AlunoNaTurma.Id, 2)
    End Sub

    ''' <summary>
    ''' The consultation logs (RGPD) that the report's runs write, found by the report's name: cleared now and when the
    ''' test ends (entities before their logs). Returns the query of their keys.
    ''' </summary>
    Private Function Consultas(relatorio As String) As String
        Dim logs = $"SELECT pk_rgpd_log FROM rgpd_log WHERE vista LIKE '{relatorio} %'"
        For Each comando In {$"DELETE FROM rgpd_log_entidade WHERE fk_rgpd_log IN ({logs})", $"DELETE FROM rgpd_log WHERE pk_rgpd_log IN ({logs})"}
            Executa(comando)
            _limpeza.Insert(0, comando)
        Next
        Return logs
    End Function

#Region "EB111, EB111b: minutes of the class council"

    ''' <summary>A meeting of the class's council (minutes 72001) chaired by a teacher, chosen as the minutes screen does.</summary>
    Private Sub Acta()
        Linha("professor", "pk_professor", "nome", Id, "Presidente J2")
        Linha("equipapedagogicaactas", "pk_equipapedagogicaactas", "data, hora, numeroata, acta, fk_presidente", Id, New Date(2026, 10, 20), "14:30", "3", "Assuntos tratados J2", Id)
        Linha("equipapedagogicaactasturma", "pk_equipapedagogicaactasturma", "fk_equipapedagogicaactas, fk_turma", Id, Id, AlunoNaTurma.Id)
        ReportingHelper.PK_EquipaPedagogicaActa = Id
    End Sub

    ''' <summary>Both layouts (pages, one sheet) print the minutes' text and chair.</summary>
    <Theory>
    <InlineData(GetType(EB111))>
    <InlineData(GetType(EB111b))>
    Public Sub Ata_do_conselho_de_turma_imprime_o_texto_e_o_presidente(tipo As Type)
        Acta()

        Dim texto = ImpressoDe(tipo)

        Assert.Contains("Assuntos tratados J2", texto)
        Assert.Contains("Presidente J2", texto)
    End Sub

    ''' <summary>
    ''' With the attachments option the agenda points attached to the minutes print; the class's subject, ticked in the
    ''' dialog, prints with its teacher among the council's members.
    ''' </summary>
    <Theory>
    <InlineData(GetType(EB111))>
    <InlineData(GetType(EB111b))>
    Public Sub Ata_com_anexos_imprime_a_ordem_de_trabalhos_e_os_docentes(tipo As Type)
        Acta()
        DisciplinaDoAno()
        Linha("ficheirosequipapedagogicaacta", "pk_ficheirosequipapedagogicaacta", "pk_ficheirosequipapedagogicaactas, descricao, numero", Id, Id, "Ponto um J2", 1)
        Linha("equipapedagogicaatasficheiro", "pk_equipapedagogicaatasficheiro", "fk_equipapedagogicaata, fk_ficheirosequipapedagogicaactas", Id, Id, Id)
        Linha("professor", "pk_professor", "nome", 72002, "Docente Física J2")
        Executa("INSERT INTO ligacaoprofessorturma (fk_professor, fk_turma, fk_disciplina) VALUES (72002, @p0, @p1)", AlunoNaTurma.Id, Id)
        _limpeza.Add("DELETE FROM ligacaoprofessorturma WHERE fk_professor = 72002")

        Dim texto = ImpressoDe(tipo, Sub(f) Descendentes(f).OfType(Of CheckBox)().Single(Function(c) c.Name = "ckbAnexo").Checked = True)

        Assert.Contains("Ponto um J2", texto)
        Assert.Contains("Docente Física J2", texto)
    End Sub

    <Theory>
    <InlineData(GetType(EB111))>
    <InlineData(GetType(EB111b))>
    Public Sub Ata_sem_convocatoria_escolhida_avisa(tipo As Type)
        Assert.Equal("Não selecionou a convocatória.", AvisoDe(Sub() JanelaPrincipal.NovoBotao(tipo).Print(False)))
    End Sub

#End Region

#Region "EB112: training contract"

    ''' <summary>The class's course (72001) with one clause of its contract.</summary>
    Private Sub Contrato()
        Linha("curso", "pk_curso", "nome", Id, "Curso J2")
        Executa("UPDATE turma SET fk_curso = @p0 WHERE pk_turma = @p1", Id, AlunoNaTurma.Id)
        Linha("contratocursoclausula", "pk_contratocursoclausula", "fk_curso, ordem, clausula, texto", Id, Id, 1, "Cláusula 1.ª", "Deveres do formando J2")
    End Sub

    <Fact>
    Public Sub EB112_imprime_o_contrato_do_aluno_com_as_clausulas_do_curso()
        Contrato()
        Consultas("EB112")

        Dim texto = ImpressoDe(GetType(EB112))

        Assert.Contains("Deveres do formando J2", texto)
        Assert.Contains(AlunoNaTurma.Nome, texto)
    End Sub

    ''' <summary>For the whole class every student gets a contract page, and one consultation log names the students printed.</summary>
    <Fact>
    Public Sub EB112_para_todos_os_alunos_imprime_e_regista_cada_aluno()
        Contrato()
        Colega()
        Dim logs = Consultas("EB112")

        Dim texto = ImpressoDe(GetType(EB112), Sub(f) Descendentes(f).OfType(Of CheckBox)().Single(Function(c) c.Text = "Todos os alunos").Checked = True)

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Bernardo Colega J2", texto)
        Dim registados = InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, $"SELECT identidade FROM rgpd_log_entidade WHERE NOT consultou AND fk_rgpd_log IN ({logs}) ORDER BY 1")
        Assert.Equal({AlunoNaTurma.Id, Id}, registados.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToArray())
    End Sub

    ''' <summary>Without a student, or a course contract with no clauses, the contract warns and prints nothing.</summary>
    <Theory>
    <InlineData(False, "Não estão definidas as cláusulas do contrato do curso")>
    <InlineData(True, "Não selecionou o(a) aluno(a).")>
    Public Sub EB112_sem_aluno_ou_clausulas_avisa(semAluno As Boolean, aviso As String)
        If semAluno Then SessionHelper.GetFromSession().Report.FK_Aluno = 0
        BotoesEB003AteEB050Tests.AvisaENaoImprime(JanelaPrincipal.NovoBotao(GetType(EB112)), aviso)
    End Sub

#End Region

#Region "EB134, EB134a, EB134b: call sheets"

    ''' <summary>The class in the 11th year (72001) with a subject offered (72001) and a room (72001).</summary>
    Private Sub DisciplinaDoAno()
        AnoEmCurso()
        Linha("nomeanoescolar", "pk_nomeanoescolar", "designacao, fk_nivelensino", Id, "11.º Ano", 5)
        Executa("UPDATE turma SET fk_ano = @p0 WHERE pk_turma = @p1", Id, AlunoNaTurma.Id)
        Linha("disciplina", "pk_disciplina", "nomeextenso, nomereduzido, codigo", Id, "Física J2", "FJ2", 7)
        Linha("matrizcurricular", "pk_matrizcurricular", "fk_disciplina", Id, Id)
        Linha("ofertacurricular", "pk_ofertacurricular", "fk_matrizcurricular, fk_turma", Id, Id, AlunoNaTurma.Id)
        Linha("sala", "pk_sala", "abreviatura", Id, "Sala J2")
    End Sub

    ''' <summary>Picks the year, subject, level, phase and room of the rows inserted and ticks every student listed.</summary>
    Private Shared Sub Escolhe(f As Form)
        Dim escolhas As New Dictionary(Of String, String) From {{"cmbNivel", "3"}, {"cmbAno", CStr(Id)}, {"cmbFase", "1"}, {"cmbDisciplina", CStr(Id)}, {"cmbEscola", CStr(Id)}, {"cmbSala", CStr(Id)}}
        For Each c In escolhas.Keys.SelectMany(Function(n) Descendentes(f).OfType(Of ComboBox)().Where(Function(x) x.Name = n)).ToList()
            Dim valor = escolhas(c.Name)
            Dim i = Enumerable.Range(0, c.Items.Count).Where(Function(n) Convert.ToString(CType(c.Items(n), DataRowView)(0)).Split("#"c)(0) = valor).DefaultIfEmpty(-1).First()
            If i >= 0 Then c.SelectedIndex = i
        Next
        Marca(f, Function(nome) True)
    End Sub

    ''' <summary>Ticks the students of the dialog's grid whose name passes, unticks the others.</summary>
    Private Shared Sub Marca(f As Form, quem As Func(Of String, Boolean))
        Dim grelha = Descendentes(f).OfType(Of DataGridView)().Single(Function(g) g.Name = "DGAlunos")
        For Each r As DataRow In CType(grelha.DataSource, DataTable).Rows
            r("Sel") = quem(CStr(r("Nome")))
        Next
    End Sub

    <Theory>
    <InlineData(GetType(EB134))>
    <InlineData(GetType(EB134a))>
    Public Sub Pauta_de_chamada_imprime_os_alunos_da_disciplina(tipo As Type)
        DisciplinaDoAno()
        BotoesEB003AteEB050Tests.ImprimeCom(tipo, AlunoNaTurma.Nome, AddressOf Escolhe)
    End Sub

    ''' <summary>Only the students ticked in the dialog are called: the unticked classmate is left out.</summary>
    <Theory>
    <InlineData(GetType(EB134))>
    <InlineData(GetType(EB134a))>
    Public Sub Pauta_de_chamada_leva_so_os_alunos_marcados(tipo As Type)
        DisciplinaDoAno()
        Colega()

        Dim texto = ImpressoDe(tipo, Sub(f)
                                    Escolhe(f)
                                    Marca(f, Function(nome) nome = AlunoNaTurma.Nome)
                                End Sub)

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.DoesNotContain("Bernardo Colega J2", texto)
    End Sub

    ''' <summary>A date outside the session's school year is refused with the reason, and nothing prints.</summary>
    <Theory>
    <InlineData(GetType(EB134))>
    <InlineData(GetType(EB134a))>
    Public Sub Pauta_de_chamada_com_data_fora_do_ano_letivo_avisa(tipo As Type)
        DisciplinaDoAno()
        SessionHelper.GetFromSession().AnoLectivo.Fim3PGlobal = Today.AddDays(-1)
        Dim avisos As String = Nothing

        Assert.Null(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), avisos, AddressOf Escolhe))
        Assert.Contains("A data não pode estar fora do alcance do ano letivo ativo.", avisos)
    End Sub

    <Fact>
    Public Sub EB134b_imprime_os_inscritos_na_prova_de_equivalencia()
        DisciplinaDoAno()
        Linha("escolaagrupamento", "pk_escolaagrupamento", "fk_escola, nome, morada, codigomisi", Id, ApplicationHelper.GetFromApplication().Escola.ID, "Escola J2", "Rua J2", 4021)
        Linha("inscricaoprovaequivfreq", "pk_inscricaoprovaequivfreq", "fk_aluno, fk_matricula, fk_turma, fk_disciplina, fk_nivelensino, anolectivo, fase", Id, AlunoNaTurma.Id, AlunoNaTurma.Id, AlunoNaTurma.Id, Id, 3, AlunoNaTurma.Ano, 1)

        Dim texto = ImpressoDe(GetType(EB134b), AddressOf Escolhe)

        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Escola J2 (4021)", texto)
        Assert.Contains("07 Física J2", texto)
    End Sub

#End Region

#Region "EB194: enrolment renewals"

    ''' <summary>Clicks EB194 (made as the start does), reads the lines of the renewals' list it opens and clicks the first one's file.</summary>
    Private Shared Function ListaEDescarrega() As String()
        Dim linhas As String() = Nothing
        AoAbrir(Function(f) TypeOf f Is JListaRenovacoes,
                Sub(f)
                    Dim dg = Descendentes(f).OfType(Of DataGridView)().Single(Function(g) g.Name = "DG")
                    linhas = dg.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
                    dg.CurrentCell = dg.Rows(0).Cells(0)
                    GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(dg, {New DataGridViewCellEventArgs(dg.Columns("dgtFile").Index, 0)})
                    f.Close()
                End Sub,
                Sub() JanelaPrincipal.NovoBotao(GetType(EB194)).Print(False))
        Return linhas
    End Function

    ''' <summary>The student's renewal document, made when he has none, is listed; a click on it downloads it.</summary>
    <Fact>
    Public Sub EB194_lista_e_descarrega_a_renovacao_do_aluno()
        Consultas("EB194")
        _limpeza.Add($"DELETE FROM logrenovacaomatricula WHERE fk_aluno = {AlunoNaTurma.Id}")

        Dim linhas = ListaEDescarrega()

        Dim caminho = IO.Path.Combine(InovarMais.Core.Web.Downloads.DownloadFolder(), linhas(0).Split(" "c)(0) & ".pdf")
        Try
            Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDoPdf(IO.File.ReadAllBytes(caminho)))
        Finally
            IO.File.Delete(caminho)
        End Try
    End Sub

    ''' <summary>A student who has a renewal document gets it listed as it is, without a new one made; a click downloads it.</summary>
    <Fact>
    Public Sub EB194_com_renovacao_guardada_lista_a_que_existe()
        Consultas("EB194")
        Dim pdf = New Byte() {37, 80, 68, 70, 74, 50}
        Linha("logrenovacaomatricula", "pk_logrenovacaomatricula", "fk_aluno, fk_matricula, codigo, ficheiro", Id, AlunoNaTurma.Id, AlunoNaTurma.Id, "RMJ2", pdf)
        _limpeza.Insert(0, $"DELETE FROM logrenovacaomatricula WHERE fk_aluno = {AlunoNaTurma.Id}")

        Dim linhas = ListaEDescarrega()

        Dim caminho = IO.Path.Combine(InovarMais.Core.Web.Downloads.DownloadFolder(), "RMJ2.pdf")
        Try
            Assert.Single(linhas)
            Assert.StartsWith("RMJ2 - ", linhas(0))
            Assert.Equal(pdf, IO.File.ReadAllBytes(caminho))
        Finally
            IO.File.Delete(caminho)
        End Try
    End Sub

    <Fact>
    Public Sub EB194_aluno_sem_matricula_nem_renovacoes_avisa()
        Dim r = SessionHelper.GetFromSession().Report
        r.FK_Aluno = 72999 : r.FK_Matricula = 0
        Assert.Equal("Não existem documentos para este aluno.", AvisoDe(Sub() JanelaPrincipal.NovoBotao(GetType(EB194)).Print(False)))
    End Sub

#End Region

End Class
