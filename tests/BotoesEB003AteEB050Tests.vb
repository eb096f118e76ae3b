Imports System.Windows.Forms
Imports InovarMais.Core.Bus

''' <summary>The report buttons EB003 to EB050, each through its own print path.</summary>
Public Class BotoesEB003AteEB050Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    ''' <summary>
    ''' Clicks the button (Print(False)) and answers the windows it opens: the options dialog is filled by the
    ''' choice and printed; any other window (warning, error) is read and closed. Returns the printed file's text
    ''' (Nothing when none), and the windows' texts in avisos.
    ''' </summary>
    Friend Shared Function Imprime(botao As IAmReportButton, ByRef avisos As String, Optional escolhe As Action(Of Form) = Nothing) As String
        ' A file that an earlier test's background print still hands on is delivered before this one listens.
        Aguarda(1)
        Dim impresso As New Impresso()
        Dim textos As New List(Of String)
        Dim tratadas As New HashSet(Of Form)
        Dim voltas = 0
        Using relogio As New Timer With {.Interval = 50}
            AddHandler relogio.Tick,
                Sub()
                    voltas += 1
                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not tratadas.Contains(x)).ToList()
                        tratadas.Add(f)
                        If Descendentes(f).OfType(Of Button)().Any(Function(b) b.Name = "btnSave") Then
                            ' Clicked from a timer of its own: a warning that the click opens finds this one free.
                            Dim clique As New Timer With {.Interval = 10}
                            AddHandler clique.Tick, Sub()
                                                        clique.Stop()
                                                        Try
                                                        ' The 1st term, where the dialog asks for one.
                                                        For Each r In Descendentes(f).OfType(Of RadioButton)().Where(Function(x) x.Name = "rbt1Periodo")
                                                            r.Checked = True
                                                        Next
                                                        If escolhe IsNot Nothing Then escolhe(f)
                                                        Descendentes(f).OfType(Of Button)().Single(Function(b) b.Name = "btnSave").PerformClick()
                                                        Catch ex As Exception
                                                            textos.Add(ex.ToString())
                                                        End Try
                                                        If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                                                    End Sub
                            clique.Start()
                        Else
                            textos.Add(f.GetType().Name & ": " & String.Join(" ", Descendentes(f).Where(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is Label).Select(Function(c) c.Text)))
                            f.Close()
                        End If
                    Next
                    If voltas > 400 Then Application.OpenForms.Cast(Of Form)().ToList().ForEach(Sub(x) x.Close())
                End Sub
            relogio.Start()
            MessageBus.Instance.Register(impresso)
            Try
                botao.Print(False)
                ' Work that the code runs in the background ends on the UI thread: wait for the file.
                Dim ate = Now.AddSeconds(20)
                While impresso.Ficheiro Is Nothing AndAlso botao.PDF Is Nothing AndAlso Now < ate AndAlso (textos.Count = 0 OrElse Application.OpenForms.Count > 0)
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End While
            Finally
                MessageBus.Instance.Unregister(impresso)
            End Try
        End Using
        avisos = String.Join(" | ", textos)
        Dim ficheiro = If(impresso.Ficheiro, botao.PDF)
        Return If(ficheiro Is Nothing, Nothing, BotoesEB169AteEB231Tests.Texto(ficheiro))
    End Function

    ''' <summary>Asserts that the button, made as the start does, prints a file with the text.</summary>
    Friend Shared Sub ImprimeCom(tipo As Type, texto As String, Optional escolhe As Action(Of Form) = Nothing)
        Dim avisos As String = Nothing
        Dim impresso = If(Imprime(JanelaPrincipal.NovoBotao(tipo), avisos, escolhe), "(sem ficheiro)")
        Assert.True(impresso.Contains(texto), $"{tipo.Name}: {Left(impresso, 300)} / {Left(avisos, 1500)}")
    End Sub

    ''' <summary>Asserts that the button prints nothing and warns with the text.</summary>
    Friend Shared Sub AvisaENaoImprime(botao As IAmReportButton, aviso As String)
        Dim avisos As String = Nothing
        Assert.Null(Imprime(botao, avisos))
        Assert.Contains(aviso, avisos)
    End Sub

    ''' <summary>The options dialog answered with its defaults (1st term), the file holds the class's student.</summary>
    <Theory>
    <InlineData(GetType(EB003))>
    <InlineData(GetType(EB003F))>
    <InlineData(GetType(EB003b))>
    <InlineData(GetType(EB004))>
    <InlineData(GetType(EB004b))>
    <InlineData(GetType(EB005))>
    <InlineData(GetType(EB007))>
    <InlineData(GetType(EB008))>
    <InlineData(GetType(EB008a))>
    <InlineData(GetType(EB014))>
    <InlineData(GetType(EB021))>
    <InlineData(GetType(EB021S))>
    <InlineData(GetType(EB022))>
    Public Sub Botao_com_opcoes_imprime_o_aluno(tipo As Type)
        ImprimeCom(tipo, AlunoNaTurma.Nome)
    End Sub

    ''' <summary>The class sheets (pautas) read the class's course.</summary>
    <Theory>
    <InlineData(GetType(EB030))>
    <InlineData(GetType(EB030a))>
    Public Sub Pauta_do_curso_da_turma_imprime_o_aluno(tipo As Type)
        Executa("INSERT INTO curso (pk_curso, nome) VALUES (91000, 'Curso T1')")
        Executa("UPDATE turma SET fk_curso = 91000 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Try
            ImprimeCom(tipo, AlunoNaTurma.Nome)
        Finally
            Executa("UPDATE turma SET fk_curso = NULL WHERE pk_turma = @p0", AlunoNaTurma.Id)
            Executa("DELETE FROM curso WHERE pk_curso = 91000")
        End Try
    End Sub

    ''' <summary>Without a class chosen, the class reports warn and print nothing.</summary>
    <Theory>
    <InlineData(GetType(EB003))>
    <InlineData(GetType(EB003F))>
    Public Sub Sem_turma_avisa_que_nao_selecionou_a_turma(tipo As Type)
        SessionHelper.GetFromSession().Report.FK_Turma = 0
        Dim avisos As String = Nothing
        Assert.Null(Imprime(JanelaPrincipal.NovoBotao(tipo), avisos))
        Assert.Contains("turma", avisos, StringComparison.OrdinalIgnoreCase)
    End Sub

    ''' <summary>The reports refuse, with the reason, a student of another level or cycle and a missing subject or teacher.</summary>
    <Theory>
    <InlineData(GetType(EB017), "do 4º ao 8º ano")>
    <InlineData(GetType(EB017M), "préscolar e ensino básico até ao 8º ano")>
    <InlineData(GetType(EB017b), "Programa de Oportunidade")>
    <InlineData(GetType(EB029), "não concluiu o 3º Ciclo")>
    <InlineData(GetType(EB03D), "não tem habilitações para o 9º ano")>
    <InlineData(GetType(EB032), "Não selecionou a Disciplina")>
    <InlineData(GetType(EB033), "Não selecionou o(a) docente")>
    <InlineData(GetType(EB038), "Não seleccionou o docente")>
    <InlineData(GetType(EB003a), "a data intercalar do período não está definida")>
    <InlineData(GetType(EB003c), "a data intercalar do período não está definida")>
    <InlineData(GetType(EB03DAcores), "não tem data de conclusão do 3º ciclo")>
    <InlineData(GetType(EB03DAcoresOp), "não tem data de conclusão preenchida")>
    <InlineData(GetType(EB031e), "Não selecionou a escola")>
    <InlineData(GetType(EB031f), "Não selecionou a escola")>
    Public Sub Relatorio_sem_o_que_pede_avisa_e_nao_imprime(tipo As Type, aviso As String)
        AvisaENaoImprime(JanelaPrincipal.NovoBotao(tipo), aviso)
    End Sub

    ''' <summary>EB017b: a pupil whose year belongs to the Oportunidade programme gets the renewal form.</summary>
    <Fact>
    Public Sub EB017b_imprime_o_aluno_de_um_ano_do_programa_de_oportunidade()
        Executa("UPDATE turma SET fk_ano = 5 WHERE pk_turma = @p0", AlunoNaTurma.Id)
        Executa("INSERT INTO nivelensinoano (fk_ano, fk_nivelensino) VALUES (5, @p0)", CInt(InovarServices.EnsinoBasico.NivelEnsino.OportunidadeVocacional))
        Try
            ImprimeCom(GetType(EB017b), AlunoNaTurma.Nome)
        Finally
            Executa("DELETE FROM nivelensinoano WHERE fk_ano = 5")
        End Try
    End Sub

    ''' <summary>EB028: the note typed in the dialog for the student with an absence is printed in the student's letter.</summary>
    <Fact>
    Public Sub EB028_imprime_a_observacao_escrita_para_o_aluno()
        Executa("INSERT INTO faltaaluno (pk_faltaaluno, fk_matricula, fk_disciplina, data, tempos, justificada, fk_tipofalta) VALUES (@p0, @p1, 1, @p2, 1, false, 1)", 91028, AlunoNaTurma.Id, Date.Today)
        ' The dialog stays open after it prints: it is closed once the print has had its time.
        BotoesProfissionalP002AteP048Tests.Espera = 5
        Try
            Dim texto = BotoesProfissionalP002AteP048Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(EB028)), GetType(JEscolheImpressaoComunicacaoDeFaltas),
                                                     Sub(f)
                                                         Dim linha = Controlo(Of ListView)(f, "lvAlunos").Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = AlunoNaTurma.Nome)
                                                         linha.Checked = True
                                                         CType(linha.SubItems(2), Gizmox.WebGUI.Forms.ListViewItem.ListViewSubControlItem).Control.Text = "Faltou à visita de estudo"
                                                     End Sub)
            Assert.Contains("Faltou à visita de estudo", texto)
        Finally
            BotoesProfissionalP002AteP048Tests.Espera = 30
            Executa("DELETE FROM faltaaluno WHERE pk_faltaaluno = @p0", 91028)
        End Try
    End Sub

    ''' <summary>With no rows for the selection (no grades, absences or summaries), the reports say so and print nothing.</summary>
    <Theory>
    <InlineData(GetType(EB012))>
    <InlineData(GetType(EB015))>
    <InlineData(GetType(EB028))>
    <InlineData(GetType(EB028D))>
    <InlineData(GetType(EB031))>
    <InlineData(GetType(EB031_Ex))>
    <InlineData(GetType(EB031a))>
    <InlineData(GetType(EB031b))>
    <InlineData(GetType(EB031c))>
    <InlineData(GetType(EB031d))>
    <InlineData(GetType(EB035))>
    <InlineData(GetType(EB039))>
    <InlineData(GetType(EB050))>
    Public Sub Sem_registos_avisa_e_nao_imprime(tipo As Type)
        Dim avisos As String = Nothing
        ' Every level of teaching, where the dialog asks for them.
        Assert.Null(Imprime(JanelaPrincipal.NovoBotao(tipo), avisos, Sub(f) Descendentes(f).OfType(Of CheckBox)().Where(Function(c) c.Name = "chkAll").ToList().ForEach(Sub(c) c.Checked = True)))
        Assert.Matches("Não existem (registos|dados) para imprimir", avisos)
    End Sub

    ''' <summary>The class lists and absence sheets, with the full name chosen in the dialog, hold the class's student.</summary>
    <Theory>
    <InlineData(GetType(EB009))>
    <InlineData(GetType(EB009b))>
    <InlineData(GetType(EB009c))>
    <InlineData(GetType(EB013))>
    <InlineData(GetType(EB013b))>
    Public Sub Com_nome_completo_imprime_o_aluno(tipo As Type)
        ImprimeCom(tipo, AlunoNaTurma.Nome, Sub(f) Descendentes(f).OfType(Of RadioButton)().Where(Function(r) r.Name = "rbtnNao" OrElse r.Name = "rbtnCompleto").ToList().ForEach(Sub(r) r.Checked = True))
    End Sub

End Class
