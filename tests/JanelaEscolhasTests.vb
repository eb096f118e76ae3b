Imports System.Windows.Forms

''' <summary>
''' The start's main window (JanelaPrincipal) sets what the host's screens set before a bar's button ran: the shipped
''' professional class TPI1 chosen under its level, and the teacher, subject and recovery season chosen in its lists;
''' the buttons that read them print.
''' </summary>
Public Class JanelaEscolhasTests
    Implements IDisposable

    Private ReadOnly _janela As JanelaPrincipal

    ''' <summary>The start's loading (Arranque.Carrega) and its main window.</summary>
    Public Sub New()
        Prepara()
        Arranque.EntraUtilizador()
        Vars.Variaveis.CarregaSessionHelper()
        _janela = New JanelaPrincipal()
        _janela.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _janela.Dispose()
    End Sub

    ''' <summary>Ticks the row (level, year, class) of the window's class selector that starts with the text, as a click on its box does.</summary>
    Private Sub Marca(grelha As String, texto As String)
        Dim g = Controlo(Of DataGridView)(_janela, grelha)
        Dim linha = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value).StartsWith(texto))
        ' The box takes the click's value, as no cell is being edited.
        g.CurrentCell = Nothing
        linha.Cells(0).Value = True
        g.GetType().GetMethod("OnCellContentClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(g, {New DataGridViewCellEventArgs(0, linha.Index)})
        Aguarda(1)
    End Sub

    ''' <summary>Chooses, in the window's list of the title, the entry that starts with the text.</summary>
    Private Sub Escolhe(lista As String, texto As String)
        Dim combo = Controlo(Of ComboBox)(_janela, lista)
        combo.SelectedItem = combo.Items.Cast(Of Object)().First(Function(i) i.ToString().StartsWith(texto))
    End Sub

    Private Sub Turma(nivel As String, ano As String, turma As String)
        Marca("dgNiveis", nivel)
        Marca("dgAnos", ano)
        Marca("dgTurmas", turma)
    End Sub

    ''' <summary>The window stays open behind the buttons' dialogs (the print helpers close any other window that opens).</summary>
    Private Sub Esconde()
        _janela.Hide()
    End Sub

    ''' <summary>TPI1, under the professional level, lists its enrolled students and leaves its course in the session: its course plan prints the course's subject.</summary>
    <Fact>
    Public Sub Turma_profissional_escolhida_imprime_o_plano_do_seu_curso()
        Turma("Ensino Profissional", "10.º Ano", "TPI1")

        Assert.Contains("Carla Sofia Pereira", Descendentes(_janela).OfType(Of ListBox)().Single().Items.Cast(Of Object)().Select(Function(a) CStr(CallByName(a, "NomeAluno", CallType.Get))))
        Esconde()
        Assert.Contains("Programação e Sistemas de Informação", T5_ProfissionalTests.Imprime(T5_ProfissionalTests.Botao(GetType(P008)), GetType(JEscolherDadosP008)))
    End Sub

    ''' <summary>The teacher and the subject of 1A chosen in the lists: the teacher's summaries (EB033) and the subject's (EB032) print.</summary>
    <Fact>
    Public Sub Docente_e_disciplina_escolhidos_imprimem_os_sumarios()
        Turma("1.º Ciclo", "1.º Ano", "1A")
        Escolhe("Docente", "Maria Fernanda Lopes")
        Escolhe("Disciplina da turma", "Português")
        Esconde()

        Dim avisos As String = Nothing
        Assert.Contains("Maria Fernanda Lopes", If(T1_BotoesTests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB033)), avisos), avisos))
        Assert.Contains("1A", If(T1_BotoesTests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB032)), avisos), avisos))
    End Sub

    ''' <summary>The recovery season's subject and module chosen: P003b prints the make-up exam of TPI1's student.</summary>
    <Fact>
    Public Sub Disciplina_e_modulo_da_recuperacao_escolhidos_imprimem_a_prova()
        Escolhe("Disciplina da época de recuperação", "Programação")
        Escolhe("Módulo da época de recuperação", "M1")
        Esconde()

        Dim texto = T5_ProfissionalTests.Imprime(T5_ProfissionalTests.Botao(GetType(P003b)), GetType(JEscolherDadosP003),
                                                 Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "CkModuloSeleccionado").Checked = True)
        Assert.Contains("Diogo Miguel Santos", texto)
        Assert.Contains("12 (doze)", texto)
    End Sub

    ''' <summary>The classes a user may choose hold the professional classes of the professional year given, under their level; 0 leaves them out.</summary>
    <Theory>
    <InlineData(AlunoNaTurma.Ano, True)>
    <InlineData(0, False)>
    Public Sub Turmas_do_utilizador_tem_as_profissionais_do_ano_profissional(anoProfissional As Integer, comTPI1 As Boolean)
        Dim turmas = New InovarServices.GLOBAL_.TurmaService().DaListaTurmasParaUtilizador(1, AlunoNaTurma.Ano, anoProfissional, 1, 0, True, False, False, False, False, False)

        Assert.Equal(comTPI1, turmas.Any(Function(t) t.NomeTurma = "TPI1" AndAlso t.FK_NivelEnsino = InovarServices.EnsinoBasico.NivelEnsino.EnsinoProfissional AndAlso t.ModalidadeEnsino_ = InovarServices.ModalidadeDeEnsino.Profissional))
        Assert.Contains(turmas, Function(t) t.NomeTurma = "1A")
    End Sub

End Class
