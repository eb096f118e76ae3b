Imports System.Windows.Forms

''' <summary>
''' The start's main window (JanelaPrincipal) sets what the host's screens set before a bar's button ran: the shipped
''' professional class TPI1 chosen under its level, and the teacher, subject, recovery season and the other selections
''' chosen in its lists; the buttons that read them print.
''' </summary>
Public Class JanelaEscolhasTests
    Implements IDisposable

    Private ReadOnly _janela As JanelaPrincipal

    ''' <summary>The start's loading (Arranque.Carrega) and its main window.</summary>
    Public Sub New()
        _janela = JanelaDoArranque()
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

    ''' <summary>The window's list of the class's students.</summary>
    Private Function Alunos() As ListBox
        Return Descendentes(_janela).OfType(Of ListBox)().Single(Function(l) Not TypeOf l Is CheckedListBox)
    End Function

    ''' <summary>The text of the file the button, made as the start makes it, prints with its dialog answered (when it opens one).</summary>
    Private Shared Function Ficheiro(tipo As Type, Optional escolhe As Action(Of Form) = Nothing) As String
        Dim avisos As String = Nothing
        Return If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(tipo), avisos, escolhe), avisos)
    End Function

    ''' <summary>The window stays open behind the buttons' dialogs (the print helpers close any other window that opens).</summary>
    Private Sub Esconde()
        _janela.Hide()
    End Sub

    ''' <summary>
    ''' TPI1, under the professional level, lists its enrolled students and leaves its course in the session: its course
    ''' plan prints the course's subject, the hours its students attended (P073, in class order) print, and so does
    ''' its year's end-of-term report on the professional grade bands (P135aWH).
    ''' </summary>
    <Fact>
    Public Sub Turma_profissional_escolhida_imprime_o_plano_do_seu_curso()
        Turma("Ensino Profissional", "10.º Ano", "TPI1")

        Assert.Contains("Carla Sofia Pereira", Alunos().Items.Cast(Of Object)().Select(Function(a) CStr(CallByName(a, "NomeAluno", CallType.Get))))
        Esconde()
        Assert.Contains("Programação e Sistemas de Informação", BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P008)), GetType(JEscolherDadosP008)))
        Assert.Contains("Diogo Miguel Santos", BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P073)), GetType(JEscolherDadosP073)))
        Escolhe("Ano escolar do relatório final de período (todas as suas turmas)", "10.º Ano")
        Assert.Contains("Classif5: 17 - 20", BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P135aWH)), GetType(JEscolhePreImpressaoOpcoes)))
    End Sub

    ''' <summary>TPI1's student with a module not yet passed: P015 asks before her certificate, and prints it on yes.</summary>
    <Fact>
    Public Sub Aluno_com_modulos_por_concluir_P015_pergunta_antes_da_certidao()
        Turma("Ensino Profissional", "10.º Ano", "TPI1")
        Alunos().SelectedIndex = Alunos().Items.Cast(Of Object)().ToList().FindIndex(Function(a) CStr(CallByName(a, "NomeAluno", CallType.Get)) = "Diogo Miguel Santos")
        Esconde()

        Dim pergunta As String = Nothing
        ' Each window it opens is answered: the options dialog is printed, the question is answered yes.
        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P015)), GetType(Form),
                                                 Sub(f)
                                                     If Not TypeOf f Is MyYesOrNoMessageBox Then Return
                                                     pergunta = Controlo(Of TextBox)(f, "txtMsg").Text
                                                     Controlo(Of Button)(f, "BtSim").PerformClick()
                                                 End Sub)
        Assert.Contains("não tem todos os módulos concluidos", pergunta)
        Assert.Contains("Diogo Miguel Santos", texto)
    End Sub

    ''' <summary>1A, with a subject and no organisation of its own (the classic periods): its grade sheet (A01C) prints a column for the subject.</summary>
    <Fact>
    Public Sub Turma_com_disciplina_imprime_a_pauta_com_a_sua_coluna()
        Turma("1.º Ciclo", "1.º Ano", "1A")
        Esconde()
        Assert.Contains("PORT", Ficheiro(GetType(A01C)))
    End Sub

    ''' <summary>The teacher and the subject of 1A chosen in the lists: the teacher's summaries (EB033) and the subject's (EB032) print.</summary>
    <Fact>
    Public Sub Docente_e_disciplina_escolhidos_imprimem_os_sumarios()
        Turma("1.º Ciclo", "1.º Ano", "1A")
        Escolhe("Docente", "Maria Fernanda Lopes")
        Escolhe("Disciplina da turma", "Português")
        Esconde()

        Dim avisos As String = Nothing
        Assert.Contains("Maria Fernanda Lopes", If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB033)), avisos), avisos))
        Assert.Contains("1A", If(BotoesEB003AteEB050Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB032)), avisos), avisos))
    End Sub

    ''' <summary>The recovery season's subject and module chosen: P003b prints the make-up exam of TPI1's student.</summary>
    <Fact>
    Public Sub Disciplina_e_modulo_da_recuperacao_escolhidos_imprimem_a_prova()
        Escolhe("Disciplina da época de recuperação", "Programação")
        Escolhe("Módulo da época de recuperação", "M1")
        Esconde()

        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P003b)), GetType(JEscolherDadosP003),
                                                 Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "CkModuloSeleccionado").Checked = True)
        Assert.Contains("Diogo Miguel Santos", texto)
        Assert.Contains("12 (doze)", texto)
    End Sub

    ''' <summary>The shift of 1A's subject chosen: the interim proposals of its students (EB142) print.</summary>
    <Fact>
    Public Sub Turno_da_disciplina_escolhido_imprime_as_propostas()
        Turma("1.º Ciclo", "1.º Ano", "1A")
        Escolhe("Disciplina da turma", "Português")
        Escolhe("Turno da disciplina", "Turno 1")
        Esconde()

        Assert.Equal({1}, SessionHelper.GetFromSession().Report.IDsOfertaTurnoProfessor)

        Dim texto = Ficheiro(GetType(EB142))
        Assert.Contains("Ana Sofia Martins", texto)
        Assert.Contains("Bom", texto)
    End Sub

    ''' <summary>The post chosen: the hours summarised in it (P045) print with its teacher.</summary>
    <Fact>
    Public Sub Cargo_escolhido_imprime_as_horas_sumariadas()
        Escolhe("Cargo do docente (profissional)", "Director de Turma")
        Esconde()

        Assert.Contains("Maria Fernanda Lopes", BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P045)), Nothing))
    End Sub

    ''' <summary>TPI1's interim moment chosen: its interim synthesis (P051I) prints the module graded before the moment's end.</summary>
    <Fact>
    Public Sub Momento_intercalar_escolhido_imprime_a_sintese()
        Turma("Ensino Profissional", "10.º Ano", "TPI1")
        Escolhe("Momento de avaliação intercalar (profissional)", "Intercalar do 1")
        Esconde()

        Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P051I)), GetType(JEscolherDadosSintesesIntercalar),
                                                 Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "chkTodos").Checked = True)
        Assert.Contains("Periodo: Intercalar do 1.º período", texto)
        Assert.Contains("M1 - Algoritmia 14 20-11-2026", texto)
    End Sub

    ''' <summary>TPI1's subject chosen: its module schedule (P105) and its final sheet (P111) print.</summary>
    <Fact>
    Public Sub Disciplina_profissional_escolhida_imprime_o_cronograma_e_a_pauta()
        Turma("Ensino Profissional", "10.º Ano", "TPI1")
        Escolhe("Disciplina da turma", "Programação")
        Esconde()

        Assert.Contains("Algoritmia", BotoesProfissionalP083AteP135Tests.Mostrado(GetType(P105)))
        Assert.Contains("Diogo Miguel Santos", BotoesProfissionalP002AteP048Tests.Imprime(BotoesProfissionalP002AteP048Tests.Botao(GetType(P111)), GetType(JEscolherAluno_Todos_SeleccionadoProfissional),
                                                                      Sub(f) Descendentes(f).OfType(Of CheckBox)().First(Function(c) c.Name = "CkbAlunoSeleccionado").Checked = True))
    End Sub

    ''' <summary>1A's parents' meeting chosen: its blocks (EB138) and its minutes with the class's students (EB199) print.</summary>
    <Fact>
    Public Sub Reuniao_com_os_encarregados_escolhida_imprime_os_blocos_e_a_ata()
        Turma("1.º Ciclo", "1.º Ano", "1A")
        Escolhe("Reunião com os encarregados de educação", "Reunião de 21-10-2026")
        Esconde()

        Assert.Contains("18:30", Ficheiro(GetType(EB138)))
        Dim ata = Ficheiro(GetType(EB199))
        Assert.Contains("Eleição do representante", ata)
        Assert.Contains("Ana Sofia Martins", ata)
    End Sub

    ''' <summary>The minutes of the department (EB211) and of the pedagogical council (EB213) chosen print their agendas.</summary>
    <Fact>
    Public Sub Atas_escolhidas_imprimem_a_ordem_de_trabalhos()
        Escolhe("Ata de departamento", "Departamento do 1.º Ciclo")
        Escolhe("Ata de outra estrutura", "Conselho Pedagógico")
        Esconde()

        Assert.Contains("Planificações do ano letivo.", Ficheiro(GetType(EB211)))
        Assert.Contains("Plano anual de atividades.", Ficheiro(GetType(EB213)))
    End Sub

    ''' <summary>1A's student with a support record chosen: her support lessons (EB121) and the class's support records (EB123) print.</summary>
    <Fact>
    Public Sub Aluno_com_ficha_de_apoio_escolhido_imprime_os_apoios()
        Turma("1.º Ciclo", "1.º Ano", "1A")
        Escolhe("Aluno com ficha de apoio", "Ana Sofia Martins")
        Esconde()

        Assert.Contains("Leitura orientada.", Ficheiro(GetType(EB121)))
        Assert.Contains("Leitura pouco fluente.", Ficheiro(GetType(EB123)))
    End Sub

    ''' <summary>The 1st year ticked among the textbooks' years: its textbook (EB135m) prints.</summary>
    <Fact>
    Public Sub Ano_dos_manuais_marcado_imprime_o_manual()
        Dim anos = Controlo(Of CheckedListBox)(_janela, "Anos dos manuais escolares")
        anos.SetItemChecked(anos.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString() = "1.º Ano"), True)
        Esconde()

        Assert.Contains("Alfa - Português 1.º Ano", Ficheiro(GetType(EB135m)))
    End Sub

    ''' <summary>7V's student chosen, with her internship and vocational course: the internship's summary sheet (CEF009) and the course's graded modules (EB189) print.</summary>
    <Fact>
    Public Sub Estagio_e_curso_do_aluno_escolhidos_imprimem()
        Turma("Ensino Vocacional", "7.º Ano", "7V")
        Alunos().SelectedIndex = 0
        Escolhe("Estágio do aluno (CEF)", "Oficina do Bairro")
        Escolhe("Curso vocacional do aluno", "Vocacional de Informática")
        Esconde()

        Assert.Contains("NomeEmpresa: Oficina do Bairro, Lda.", Ficheiro(GetType(CEF009)))
        Assert.Contains("Folha de cálculo", Ficheiro(GetType(EB189)))
    End Sub

    ''' <summary>
    ''' The print button of each options dialog that the class's reports open lies whole within the dialog, whatever its
    ''' frame, and no control in front of it covers it: the user finds it where the dialog's designer placed it.
    ''' </summary>
    <Theory>
    <InlineData("1.º Ciclo", "1.º Ano", "1A", New Type() {GetType(CEF002), GetType(CEF002E), GetType(CEF003), GetType(CEF003E), GetType(EB019), GetType(EB229), GetType(S02), GetType(S24), GetType(S26)})>
    <InlineData("Ensino Profissional", "10.º Ano", "TPI1", New Type() {GetType(P049), GetType(P075)})>
    Public Sub Botao_de_imprimir_do_dialogo_fica_inteiro_e_a_frente(nivel As String, ano As String, nomeTurma As String, botoes As Type())
        Turma(nivel, ano, nomeTurma)
        Alunos().SelectedIndex = 0
        Esconde()
        Dim vistos As New List(Of String)
        For Each botao In botoes
            AoAbrir(Function(f) f.GetType().Name.StartsWith("J"),
                    Sub(f)
                        Dim imprimir = Descendentes(f).OfType(Of Button)().Single(Function(b) b.Visible)
                        Dim lugar = imprimir.RectangleToScreen(imprimir.ClientRectangle)
                        Dim ramo As Control = imprimir
                        While ramo IsNot f
                            Dim pai = ramo.Parent, frente = pai.Controls.Cast(Of Control)().TakeWhile(Function(c) c IsNot ramo)
                            Assert.True(pai.RectangleToScreen(pai.ClientRectangle).Contains(lugar), botao.Name)
                            Assert.DoesNotContain(frente, Function(c) c.Visible AndAlso pai.RectangleToScreen(c.Bounds).IntersectsWith(lugar))
                            ramo = pai
                        End While
                        vistos.Add(botao.Name)
                        f.Close()
                    End Sub, Sub() JanelaPrincipal.NovoBotao(botao).Print(False))
        Next
        Assert.Equal(botoes.Select(Function(b) b.Name), vistos)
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
