Imports System.Windows.Forms

''' <summary>The report buttons of group G5 (Angola AO_*, CEF*, secretariat S*, A0*, ...), each through its own print path.</summary>
Public Class T7_BotoesG5
    Implements IDisposable

    Private ReadOnly _turma As New AlunoNaTurma()

    Public Sub Dispose() Implements IDisposable.Dispose
        _turma.Dispose()
    End Sub

    ''' <summary>The button made as the start makes it (JanelaPrincipal.BotoesDoBuild).</summary>
    Private Shared Function Botao(tipo As Type) As IAmReportButton
        Dim opcional = tipo.GetConstructors().FirstOrDefault(Function(c) c.GetParameters().All(Function(p) p.IsOptional))
        If opcional IsNot Nothing Then Return CType(opcional.Invoke(opcional.GetParameters().Select(Function(p) p.DefaultValue).ToArray()), IAmReportButton)
        If tipo.GetConstructor({GetType(Boolean)}) IsNot Nothing Then Return CType(Activator.CreateInstance(tipo, New Object() {False}), IAmReportButton)
        Return CType(Activator.CreateInstance(tipo, JanelaPrincipal.NomeBarraProfissional), IAmReportButton)
    End Function

    ''' <summary>Answers the options dialog as a user does: the first choice of each group of options, then Print.</summary>
    Private Shared Function ComOpcoes(acao As Func(Of String)) As String
        Dim texto As String = Nothing
        AoAbrir(Function(f) TypeOf f Is JEscolhePreImpressaoOpcoes,
                Sub(f)
                    For Each g In Descendentes(f).OfType(Of RadioButton)().GroupBy(Function(x) x.Parent)
                        If Not g.Any(Function(x) x.Checked) Then g.First().Checked = True
                    Next
                    Descendentes(f).OfType(Of Button)().Single(Function(b) b.Name = "btnSave").PerformClick()
                End Sub,
                Sub() texto = acao())
        Return texto
    End Function

    <Theory>
    <InlineData(GetType(AO_21))>
    <InlineData(GetType(AO_22))>
    <InlineData(GetType(AO_25))>
    Public Sub Botao_imprime_a_turma_com_o_aluno(tipo As Type)
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDe(Botao(tipo)))
    End Sub

    <Theory>
    <InlineData(GetType(AO_01), "AO01.pdf")>
    <InlineData(GetType(AO_02), "AO02.pdf")>
    <InlineData(GetType(AO_03), "AO03.pdf")>
    Public Sub Botao_descarrega_a_pauta_com_o_aluno(tipo As Type, ficheiro As String)
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDescarregado(Botao(tipo), ficheiro))
    End Sub

    <Theory>
    <InlineData(GetType(A01C))>
    <InlineData(GetType(A01D))>
    <InlineData(GetType(S23))>
    <InlineData(GetType(S25))>
    Public Sub Botao_com_opcoes_imprime_a_pauta_com_o_aluno(tipo As Type)
        Dim b = Botao(tipo)
        Assert.Contains(AlunoNaTurma.Nome, ComOpcoes(Function() Impresso.TextoDe(b)))
    End Sub

    ''' <summary>The student's record of assessment: one sheet per student of the class, under the student's shortened name.</summary>
    <Theory>
    <InlineData(GetType(AO_28))>
    <InlineData(GetType(AO_28F))>
    <InlineData(GetType(AO_28_2021))>
    <InlineData(GetType(AO_28F_2021))>
    <InlineData(GetType(AO_28_2025))>
    <InlineData(GetType(AO_28F_2025))>
    <InlineData(GetType(S03G))>
    Public Sub Botao_com_opcoes_imprime_a_ficha_do_aluno(tipo As Type)
        Dim b = Botao(tipo)
        Dim nome = New InovarServices.GLOBAL_.UtilService().ReduzNomeEColocaPriLetraMaiuscula(AlunoNaTurma.Nome)
        Assert.Contains(nome, ComOpcoes(Function() Impresso.TextoDe(b)))
    End Sub

    ''' <summary>
    ''' The buttons that build the selected classes in a background task: the file comes when the window's message
    ''' loop runs the task's follow-up, as the program's loop does after the dialog.
    ''' </summary>
    <Theory>
    <InlineData(GetType(AO_15))>
    <InlineData(GetType(AO_20))>
    <InlineData(GetType(AO_27a))>
    <InlineData(GetType(AO_27b))>
    <InlineData(GetType(S10))>
    <InlineData(GetType(S16))>
    Public Sub Botao_com_opcoes_imprime_no_fim_da_tarefa_o_aluno(tipo As Type)
        Dim b = Botao(tipo)
        Dim impresso As New Impresso()
        InovarMais.Core.Bus.MessageBus.Instance.Register(impresso)
        Try
            ComOpcoes(Function()
                          b.Print(False)
                          Return Nothing
                      End Function)
            Dim relogio = Stopwatch.StartNew()
            While impresso.Ficheiro Is Nothing AndAlso relogio.ElapsedMilliseconds < 5000
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        Finally
            InovarMais.Core.Bus.MessageBus.Instance.Unregister(impresso)
        End Try
        Assert.NotNull(impresso.Ficheiro)
        Assert.Contains(AlunoNaTurma.Nome, Impresso.TextoDoPdf(impresso.Ficheiro))
    End Sub

    ''' <summary>Without the record the report rests on, the button warns and prints nothing.</summary>
    <Theory>
    <InlineData(GetType(AO_04), "Não existe uma habilitação.")>
    <InlineData(GetType(AO_05), "Não existe uma habilitação.")>
    <InlineData(GetType(AO_26), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26_2021), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26_2025), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26A), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26A_2021), "Não existem dados para imprimir.")>
    <InlineData(GetType(AO_26A_2025), "Não existem dados para imprimir.")>
    <InlineData(GetType(CEF007), "Não existem registos para imprimir.")>
    <InlineData(GetType(S21), "Não existem registos para imprimir.")>
    Public Sub Botao_sem_registos_avisa(tipo As Type, aviso As String)
        Dim b = Botao(tipo)
        Assert.Equal(aviso, AvisoDe(Sub() b.Print(False)))
        Assert.Null(b.PDF)
    End Sub

    ''' <summary>A selection the report needs and the session lacks: the warning names it.</summary>
    <Theory>
    <InlineData(GetType(CEF006), "Não selecionou o(a) docente.")>
    <InlineData(GetType(CEF010), "Não selecionou o(a) docente.")>
    <InlineData(GetType(CEF009), "Não selecionou o(a) aluno(a).")>
    Public Sub Botao_sem_a_selecao_avisa(tipo As Type, aviso As String)
        Dim b = Botao(tipo)
        Assert.Equal(aviso, AvisoDe(Sub() b.Print(False)))
    End Sub

End Class
