Imports System.Windows.Forms

''' <summary>The report buttons EB169-EB231: each prints, through its own print path, the rows the test inserted.</summary>
Public Class BotoesEB169AteEB231Tests
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()
    Private ReadOnly _linhas As New Linhas
    Private Const Id As Integer = AlunoNaTurma.Id, Nome As String = AlunoNaTurma.Nome

    ''' <summary>The module's own loading of the session (school year, its periods, the classes' settings), as the start does.</summary>
    Public Sub New()
        Arranque.EntraUtilizador()
        Vars.Variaveis.CarregaSessionHelper()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _linhas.Apaga()
        _turma.Dispose()
    End Sub

    ''' <summary>Inserts a row (the first column is its key) that goes when the test ends.</summary>
    Private Sub Linha(tabela As String, colunas As String, ParamArray valores As Object())
        _linhas.Insere(tabela, colunas, valores)
    End Sub

    ''' <summary>
    ''' The text of the file that the button prints without sending (handed to the bus, else its PDF property). Each window
    ''' that opens: the options dialog is answered (after the change) with its
    ''' print button, the administrator's classes dialog with its own; any other window is closed and its text kept for the failure's message.
    ''' </summary>
    Friend Shared Function Imprime(botao As IAmReportButton, Optional muda As Action(Of Form) = Nothing) As String
        Dim impresso As New Impresso()
        Dim janelas As New List(Of String)
        Dim tratadas As New HashSet(Of Form)
        Dim voltas = 0
        ' What an earlier print left queued (its follow-up) runs first, before this print is watched.
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            Using relogio As New Timer With {.Interval = 50}
                AddHandler relogio.Tick,
                    Sub()
                        voltas += 1
                        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not x.IsDisposed).ToList()
                            If tratadas.Contains(f) AndAlso voltas < 100 Then Continue For
                            tratadas.Add(f)
                            ' Answered after the tick: a window that the answer opens gets the next ticks.
                            Dim janela = f
                            f.BeginInvoke(New MethodInvoker(
                                Sub()
                                    If voltas < 100 AndAlso TypeOf janela Is JEscolhePreImpressaoOpcoes Then
                                        If muda IsNot Nothing Then muda(janela)
                                        Descendentes(janela).OfType(Of Button)().Single(Function(b) b.Name = "btnSave").PerformClick()
                                    ElseIf voltas < 100 AndAlso TypeOf janela Is JImprimeCargoPorTurma Then
                                        ' The administrator (the start's user) picks the classes first: the session's one is ticked.
                                        Controlo(Of Button)(janela, "btImprimir").PerformClick()
                                    Else
                                        janelas.Add(janela.GetType().Name & ": " & String.Join(" ", Descendentes(janela).Where(Function(c) TypeOf c Is TextBox OrElse TypeOf c Is Label).Select(Function(c) c.Text)))
                                        janela.Close()
                                    End If
                                End Sub))
                        Next
                    End Sub
                relogio.Start()
                botao.Print(False)
                Aguarda(8, Function() impresso.Ficheiro IsNot Nothing OrElse botao.PDF IsNot Nothing)
            End Using
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Dim ficheiro = If(impresso.Ficheiro, botao.PDF)
        Assert.True(ficheiro IsNot Nothing, "No file; windows: " & String.Join(" / ", janelas))

        Return Texto(ficheiro)
    End Function

    ''' <summary>A PDF's text (pdftotext), a zip's (Word/Excel) entries' text, else the bytes as text.</summary>
    Friend Shared Function Texto(ficheiro As Byte()) As String
        If ficheiro.Length > 4 AndAlso Text.Encoding.ASCII.GetString(ficheiro, 0, 4) = "%PDF" Then Return Impresso.TextoDoPdf(ficheiro)
        If ficheiro.Length > 2 AndAlso ficheiro(0) = AscW("P"c) AndAlso ficheiro(1) = AscW("K"c) Then
            Using livro As New IO.Compression.ZipArchive(New IO.MemoryStream(ficheiro))
                Return String.Concat(livro.Entries.Select(Function(e) New IO.StreamReader(e.Open()).ReadToEnd()))
            End Using
        End If
        Return Text.Encoding.UTF8.GetString(ficheiro)
    End Function

    <Fact>
    Public Sub EB174_imprime_as_faltas_dos_docentes_no_intervalo()
        Linha("professor", "pk_professor, nome", 94000, "Docente T4 Faltoso")
        Linha("faltaprofessor", "pk_faltaprofessor, fk_professor, data, horainicio", 94000, 94000, Today, "08:30")
        Assert.Contains("Docente T4 Faltoso", Imprime(JanelaPrincipal.NovoBotao(GetType(EB174))))
    End Sub

    <Theory>
    <InlineData(GetType(EB169))>
    <InlineData(GetType(EB173))>
    <InlineData(GetType(EB173a))>
    <InlineData(GetType(EB181))>
    <InlineData(GetType(EB191))>
    <InlineData(GetType(EB192))>
    <InlineData(GetType(EB228))>
    <InlineData(GetType(EB231))>
    Public Sub Botao_imprime_o_aluno_da_turma(tipo As Type)
        Assert.Contains(Nome, Imprime(JanelaPrincipal.NovoBotao(tipo)))
    End Sub

    <Theory>
    <InlineData(GetType(EB200))>
    <InlineData(GetType(EB201))>
    Public Sub Botao_de_vacinas_imprime_o_aluno_com_a_vacina_prescrita(tipo As Type)
        Linha("vacinaaluno", "pk_vacinaaluno, fk_aluno, vacina, data, dataproxima", 94000, Id, "Tétano T4", #1/10/2016#, #1/10/2026#)
        Dim texto = Imprime(JanelaPrincipal.NovoBotao(tipo))
        Assert.Contains(Nome, texto)
        Assert.Contains("Tétano T4", texto)
    End Sub

    <Fact>
    Public Sub EB197_imprime_o_diretor_da_turma()
        Linha("professor", "pk_professor, nome", 94000, "Diretora T4 Turma")
        ' A class of the school: the administrator's dialog lists the school's classes.
        Executa("UPDATE turma SET fk_professordirectorturma = 94000, fk_escola = @p1 WHERE pk_turma = @p0", Id, ApplicationHelper.GetFromApplication().Escola.ID)
        Assert.Contains("Diretora T4 Turma", Imprime(JanelaPrincipal.NovoBotao(GetType(EB197))))
    End Sub

    ''' <summary>With no student chosen (nor enrolments) the buttons warn before their dialog opens.</summary>
    <Theory>
    <InlineData(GetType(EB169))>
    <InlineData(GetType(EB173))>
    <InlineData(GetType(EB184))>
    Public Sub Botao_sem_aluno_escolhido_avisa(tipo As Type)
        Dim report = SessionHelper.GetFromSession().Report
        report.FK_Aluno = 0
        report.FK_Matricula = 0
        report.Matriculas.Clear()
        Assert.Equal("Não selecionou o(a) aluno(a).", AvisoDe(Sub() JanelaPrincipal.NovoBotao(tipo).Print(False)))
    End Sub

    ''' <summary>With no class chosen the buttons warn before their dialog opens.</summary>
    <Theory>
    <InlineData(GetType(EB175))>
    <InlineData(GetType(EB178))>
    <InlineData(GetType(EB181))>
    Public Sub Botao_sem_turma_escolhida_avisa(tipo As Type)
        SessionHelper.GetFromSession().Report.Turmas.Clear()
        Assert.Equal("Não selecionou a turma.", AvisoDe(Sub() JanelaPrincipal.NovoBotao(tipo).Print(False)))
    End Sub

    <Fact>
    Public Sub EB178_imprime_as_disciplinas_da_turma()
        Linha("disciplina", "pk_disciplina, nomeextenso", 94000, "Astronomia T4")
        Linha("matrizcurricular", "pk_matrizcurricular, fk_disciplina, ordem", 94000, 94000, 1)
        Linha("ofertacurricular", "pk_ofertacurricular, fk_matrizcurricular, fk_turma", 94000, 94000, Id)
        Assert.Contains("Astronomia T4", Imprime(JanelaPrincipal.NovoBotao(GetType(EB178))))
    End Sub

    <Fact>
    Public Sub EB195_imprime_o_aluno_maior_de_idade()
        Executa("UPDATE identaluno SET nascimento = '2005-03-01' WHERE pk_identaluno = @p0", Id)
        Assert.Contains(Nome, Imprime(JanelaPrincipal.NovoBotao(GetType(EB195))))
    End Sub

    ''' <summary>EB171 prints the meeting blocks that the planning screen left in the session, with their classes.</summary>
    <Fact>
    Public Sub EB171_imprime_os_blocos_de_reunioes_da_sessao()
        Dim bloco As New Relatorios.Alunos.EB171.Formula With {.NomeBloco = "Bloco T4", .Dia = "16-12-2026", .Hora = "18:00"}
        SessionHelper.GetFromSession().Report.Blocos.Add(Tuple.Create(bloco, New List(Of Relatorios.Alunos.EB171.TurmaEscola) From {New Relatorios.Alunos.EB171.TurmaEscola With {.Turma = "TT", .Escola = "Escola Básica"}}))
        Try
            Assert.Contains("Bloco T4", Imprime(JanelaPrincipal.NovoBotao(GetType(EB171))))
        Finally
            SessionHelper.GetFromSession().Report.Blocos.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub EB171_sem_blocos_avisa_que_nao_ha_registos()
        SessionHelper.GetFromSession().Report.Blocos.Clear()
        Assert.Equal("Não existem registos para imprimir.", AvisoDe(Sub() JanelaPrincipal.NovoBotao(GetType(EB171)).Print(False)))
    End Sub

    ''' <summary>The notices print the meeting chosen in the session (EB214 the other meetings', EB215 the departments'): its agenda.</summary>
    <Theory>
    <InlineData(GetType(EB214))>
    <InlineData(GetType(EB215))>
    Public Sub Botao_imprime_a_convocatoria_da_reuniao_escolhida(tipo As Type)
        Linha("estruturaata", "pk_estruturaata, designacao", 94000, "Conselho T4")
        Linha("ata", "pk_ata, fk_estruturaata, data", 94000, 94000, #12/16/2026 6:00:00 PM#)
        Linha("ataordemtrabalhos", "fk_ata, ordem, texto", 94000, 1, "Ponto único T4")
        ReportingHelper.IDAtaOutras = 94000
        ReportingHelper.IDAtaDepartamento = 94000
        Try
            Assert.Contains("Ponto único T4", Imprime(JanelaPrincipal.NovoBotao(tipo)))
        Finally
            ReportingHelper.IDAtaOutras = 0
            ReportingHelper.IDAtaDepartamento = 0
        End Try
    End Sub

    <Theory>
    <InlineData(GetType(EB214))>
    <InlineData(GetType(EB215))>
    Public Sub Botao_sem_convocatoria_escolhida_avisa(tipo As Type)
        Assert.Equal("Não seleccionou a convocatória.", AvisoDe(Sub() JanelaPrincipal.NovoBotao(tipo).Print(False)))
    End Sub

    ''' <summary>The meetings' calendar prints the class's meeting (its day and hour) in the moment the dialog chose.</summary>
    <Fact>
    Public Sub EB176_imprime_a_reuniao_da_turma_no_momento_escolhido()
        Linha("calendariomomento", "pk_calendariomomento, designacao, ordem", 94000, "Momento T4", 1)
        Linha("calendarioreunioes", "pk_calendarioreunioes, fk_momento, fk_turma, data, horainicio", 94000, 94000, Id, #12/16/2026#, "18:30")
        Dim texto = Imprime(JanelaPrincipal.NovoBotao(GetType(EB176)), Sub(f) Descendentes(f).OfType(Of ComboBox)().Single(Function(c) c.Name = "cbxMomentos").SelectedValue = 94000)
        Assert.Contains("16/12/2026", texto)
        Assert.Contains("18:30", texto)
    End Sub

End Class
