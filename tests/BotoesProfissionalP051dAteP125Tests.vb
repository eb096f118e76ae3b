Imports System.Windows.Forms

''' <summary>
''' The professional buttons P051d-P125, made as the start makes them for the professional bar, print the
''' rows that the test adds for the fixture's student and class. The school has the professional part installed
''' (subsistema PROFISSIONAL), so the module loads the professional settings as it does for such a school.
''' </summary>
Public Class BotoesProfissionalP051dAteP125Tests
    Implements IDisposable

    Private Const Id As Integer = 96000, Professor As String = "Teodora Diretora Teste"
    Private ReadOnly _turma As New AlunoNaTurma()
    Private ReadOnly _instalado As Boolean
    Private ReadOnly _periodos As Date()

    Public Sub New()
        _instalado = CInt(InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, "SELECT count(*) FROM subsistema WHERE codigo = 'PROFISSIONAL' AND ativo").Rows(0)(0)) > 0
        If Not _instalado Then Carrega("INSERT INTO subsistema (codigo, ativo) VALUES ('PROFISSIONAL', TRUE) ON CONFLICT (codigo) DO UPDATE SET ativo = TRUE")
        Limpa()
        ' The terms of the professional school year (data.sql's 2026 row), as the session's loading gives them.
        _periodos = Periodos({#9/14/2026#, #12/18/2026#, #1/4/2027#, #3/26/2027#, #4/12/2027#, #6/30/2027#})
    End Sub

    ''' <summary>Sets the session's professional term dates (start and end of each term); the dates they had.</summary>
    Private Shared Function Periodos(datas As Date()) As Date()
        With SessionHelper.GetFromSession().AnoLectivoProfissional
            Dim antes = {.AnoLectivoInicio1Periodo, .AnoLectivoFim1Periodo, .AnoLectivoInicio2Periodo, .AnoLectivoFim2Periodo, .AnoLectivoInicio3Periodo, .AnoLectivoFim3Periodo}
            .AnoLectivoInicio1Periodo = datas(0) : .AnoLectivoFim1Periodo = datas(1)
            .AnoLectivoInicio2Periodo = datas(2) : .AnoLectivoFim2Periodo = datas(3)
            .AnoLectivoInicio3Periodo = datas(4) : .AnoLectivoFim3Periodo = datas(5)
            Return antes
        End With
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Limpa()
        Periodos(_periodos)
        _turma.Dispose()
        If Not _instalado Then Carrega("DELETE FROM subsistema WHERE codigo = 'PROFISSIONAL'")
    End Sub

    ''' <summary>Changes the installed parts and loads the module's settings again, as the program does at its start.</summary>
    Private Shared Sub Carrega(comando As String)
        Executa(comando)
        InovarServices.SubSistema.Init.Refresh()
        ApplicationHelper.Refresh()
    End Sub

    Private Shared Sub Limpa()
        Executa("DELETE FROM professor WHERE pk_professor = @p0", Id)
        Executa("DELETE FROM profissional.processodisciplinar WHERE pk_processodisciplinar = @p0", Id)
        Executa("DELETE FROM profissional.matriculaalunopap WHERE pk_matriculaalunopap = @p0", Id)
        Executa("DELETE FROM profissional.horario WHERE pk_horario = @p0", Id)
    End Sub

    ''' <summary>The button as the start makes it for the professional bar (a mode flag False, other options their defaults).</summary>
    Private Shared Function Cria(tipo As Type) As IAmReportButton
        Dim ctor = tipo.GetConstructors().OrderBy(Function(c) c.GetParameters().Length).First(Function(c) c.GetParameters()(0).ParameterType Is GetType(String))
        Return CType(ctor.Invoke(ctor.GetParameters().Select(Function(p, i) If(i = 0, JanelaPrincipal.NomeBarraProfissional, If(p.IsOptional, p.DefaultValue, CObj(False)))).ToArray()), IAmReportButton)
    End Function

    <Theory>
    <InlineData(GetType(P076), "fk_professordirectorturma")>
    <InlineData(GetType(P086), "fk_professordirectorturma")>
    <InlineData(GetType(P106), "fk_professordirectorcurso")>
    Public Sub Relacao_de_directores_descarrega_o_director_da_turma(botao As Type, coluna As String)
        Executa("INSERT INTO professor (pk_professor, nome) VALUES (@p0, @p1)", Id, Professor)
        Executa($"UPDATE profissional.turma SET {coluna} = @p0 WHERE pk_turma = @p1", Id, AlunoNaTurma.Id)
        Assert.Contains(Professor, Impresso.TextoDe(Cria(botao)))
    End Sub

    <Theory>
    <InlineData(GetType(P059))>
    <InlineData(GetType(P059a))>
    Public Sub Requerimento_descarrega_o_aluno_selecionado(botao As Type)
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDe(Cria(botao)))
    End Sub

    <Fact>
    Public Sub P113_descarrega_os_alunos_com_ocorrencias_disciplinares()
        Executa("INSERT INTO profissional.processodisciplinar (pk_processodisciplinar, fk_turma, fk_aluno, dataocorrencia, descricao) VALUES (@p0, @p1, @p1, '2026-10-05', 'Ocorrência')", Id, AlunoNaTurma.Id)
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDe(Cria(GetType(P113))))
    End Sub

    <Fact>
    Public Sub P115_descarrega_os_projetos_PAP_da_turma()
        Executa("INSERT INTO profissional.matriculaalunopap (pk_matriculaalunopap, fk_aluno, fk_turma, projecto) VALUES (@p0, @p1, @p1, 'Projeto Horta Teste')", Id, AlunoNaTurma.Id)
        Dim texto = Impresso.TextoDescarregado(Cria(GetType(P115)), "ListagemProjetosPAP.pdf")
        Assert.Contains(AlunoNaTurma.Nome, texto)
        Assert.Contains("Projeto Horta Teste", texto)
    End Sub

    <Fact>
    Public Sub P094_imprime_a_pauta_FCT_da_turma()
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDe(Cria(GetType(P094))))
    End Sub

    ''' <summary>With the fixture's bare class and nothing chosen on the screens, each button warns and prints nothing.</summary>
    <Theory>
    <InlineData(GetType(P065), "Não indicou a Turma/Disciplina.")>
    <InlineData(GetType(P066), "Não indicou a Turma/Disciplina.")>
    <InlineData(GetType(P085), "Não existem Alunos para imprimir.")>
    <InlineData(GetType(P094b), "Não existem dados para imprimir.")>
    <InlineData(GetType(P095), "Não seleccionou o(a) aluno(a).")>
    <InlineData(GetType(P096), "Não existem dados para imprimir.")>
    <InlineData(GetType(P097), "Não existem dados para imprimir.")>
    <InlineData(GetType(P099), "Não selecionou a convocatória para impressão.")>
    <InlineData(GetType(P099Dc), "Não selecionou a convocatória para impressão.")>
    <InlineData(GetType(P118), "Não indicou o módulo que pretende imprimir.")>
    <InlineData(GetType(PGrafico), "Não existem registos para imprimir.")>
    Public Sub Botao_sem_dados_escolhidos_avisa_e_nao_imprime(botao As Type, aviso As String)
        Dim impresso As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            Dim b = Cria(botao)
            Assert.Equal(aviso, AvisoDe(Sub() b.Print(False)))
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Assert.Null(impresso.Ficheiro)
    End Sub

    ''' <summary>
    ''' Runs the button's print; its dialog (named) gets the handler's answers and a click on its print button, any
    ''' warning box is kept and closed; then the window's queue runs until the file comes (the bus's or the downloads
    ''' folder's: the work may run in the background). The file's text, or the warnings when no file came.
    ''' </summary>
    Private Shared Function ImprimeComDialogo(botao As IAmReportButton, dialogo As String, ficheiro As String, Optional preenche As Action(Of Form) = Nothing) As String
        Dim caminho = IO.Path.Combine(InovarMais.Core.Web.Downloads.DownloadFolder(), ficheiro)
        IO.File.Delete(caminho)
        Dim impresso As New Impresso()
        Dim avisos As New List(Of String)
        Dim clicado = False, voltas = 0
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Using relogio As New Timer With {.Interval = 50}
            AddHandler relogio.Tick,
                Sub()
                    voltas += 1
                    For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                        If voltas > 200 Then
                            ' A window the test does not expect would block it: closed, and named for the asserts.
                            avisos.Add(f.GetType().Name)
                            f.Close()
                        ElseIf f.GetType().Name = "MyOwnMessageBox" Then
                            avisos.Add(Descendentes(f).OfType(Of TextBox)().First().Text)
                            f.Close()
                        ElseIf f.GetType().Name = dialogo AndAlso Not clicado Then
                            clicado = True
                            preenche?.Invoke(f)
                            Dim imprimir = Descendentes(f).OfType(Of Button)().First(Function(b) b.Name = "BtImprimir")
                            f.BeginInvoke(New MethodInvoker(Sub() imprimir.PerformClick()))
                        End If
                    Next
                End Sub
            relogio.Start()
            Try
                botao.Print(False)
                Dim limite = Now.AddSeconds(30)
                Do While impresso.Ficheiro Is Nothing AndAlso Not IO.File.Exists(caminho) AndAlso avisos.Count = 0 AndAlso Now < limite
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Loop
            Finally
                relogio.Stop()
                InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
            End Try
        End Using
        If impresso.Ficheiro IsNot Nothing Then Return Impresso.TextoDoPdf(impresso.Ficheiro)
        If Not IO.File.Exists(caminho) Then Return "sem ficheiro: " & String.Join(" | ", avisos)
        Try
            Return Impresso.TextoDoPdf(IO.File.ReadAllBytes(caminho))
        Finally
            IO.File.Delete(caminho)
        End Try
    End Function

    <Theory>
    <InlineData(GetType(P056), "JEscolherDadosP056", "Pedido_Atualizacao_Dados.pdf")>
    <InlineData(GetType(P125), "JEscolherDadosP125", "P125.pdf")>
    <InlineData(GetType(P078T), "JEscolherAluno_Todos_SeleccionadoProfissional", "P078T.pdf")>
    <InlineData(GetType(P065b), "JEscolherIntervaloDatasProfissional", "P065b.pdf")>
    Public Sub Botao_com_o_aluno_selecionado_no_dialogo_imprime_o_aluno(botao As Type, dialogo As String, ficheiro As String)
        Assert.Contains(AlunoNaTurma.Nome, ImprimeComDialogo(Cria(botao), dialogo, ficheiro))
    End Sub

    ''' <summary>The dialog answered with its defaults (P071's percentage, P051d's term, P112's subjects left unchosen), the fixture's class has none of the rows the report reads: a warning and no file.</summary>
    <Theory>
    <InlineData(GetType(P051d), "JEscolherDadosSinteses", "Não indicou o período")>
    <InlineData(GetType(P053), "JEscolherDadosP053", "Não existem registos para imprimir.")>
    <InlineData(GetType(P062), "JEscolherDadosP062", "Não existem registos para imprimir.")>
    <InlineData(GetType(P071), "JEscolherDadosP071", "Não indicou a Percentagem.")>
    <InlineData(GetType(P073), "JEscolherDadosP073", "Não existem Alunos para imprimir.")>
    <InlineData(GetType(P082), "JEscolherDadosP082", "Não existem dados para imprimir.")>
    <InlineData(GetType(P103), "JEscolherDadosP103", "Não existem registos para imprimir.")>
    <InlineData(GetType(P112), "JEscolherDadosP112", "Não indicou nenhuma Disciplina.")>
    Public Sub Botao_com_dialogo_sem_registos_avisa(botao As Type, dialogo As String, aviso As String)
        Assert.StartsWith("sem ficheiro: " & aviso, ImprimeComDialogo(Cria(botao), dialogo, "nenhum.pdf"))
    End Sub

    ''' <summary>From a Thursday to the next Monday, P077b prints the Monday's week too, not only the Thursday's.</summary>
    <Fact>
    Public Sub P077b_imprime_a_semana_da_data_final()
        Executa("INSERT INTO profissional.horario (pk_horario, fk_turma, dia, horainicio, horatermo, disciplina) VALUES (@p0, @p1, 1, '08:30', '09:20', 'Horta Semanal Teste')", Id, AlunoNaTurma.Id)
        Dim texto = ImprimeComDialogo(Cria(GetType(P077b)), "JEscolherIntervaloDatasProfissional", "P077b.pdf",
                                      Sub(f)
                                          Controlo(Of DateTimePicker)(f, "DTPDataInicio").Value = New Date(2026, 10, 15)
                                          Controlo(Of DateTimePicker)(f, "DTPDataFim").Value = New Date(2026, 10, 19)
                                      End Sub)
        Assert.Contains("Semana de 12 a 16", texto)
        Assert.Contains("Semana de 19 a 23", texto)
    End Sub

    ''' <summary>P077b's week (the dialog's default: this week) shows the class's Monday lesson of the timetable.</summary>
    <Fact>
    Public Sub P077b_imprime_o_horario_da_semana_da_turma()
        Executa("INSERT INTO profissional.horario (pk_horario, fk_turma, dia, horainicio, horatermo, disciplina) VALUES (@p0, @p1, 1, '08:30', '09:20', 'Horta Semanal Teste')", Id, AlunoNaTurma.Id)
        Assert.Contains("Horta Semanal Teste", ImprimeComDialogo(Cria(GetType(P077b)), "JEscolherIntervaloDatasProfissional", "P077b.pdf"))
    End Sub

End Class
