Imports System.Windows.Forms
Imports InovarMais.Core.Shared

' The tests share one database and the windows of one process: they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Setup lines the tests share: rows in the database and the dialogs that the code opens.</summary>
Public Module Contexto

    Private _fornecedores As Boolean

    ''' <summary>
    ''' The start's context (Arranque.CriaContexto) and the module's loading. Outside a web server Mono's System.Web
    ''' reads the membership and role settings from the running program's file, here the test host's: the providers
    ''' are made once from the tests' settings file, as the program gets them from its own.
    ''' </summary>
    Public Sub Prepara()
        Arranque.CriaContexto()
        If Not _fornecedores Then
            _fornecedores = True
            Dim membros = CType(Configuration.ConfigurationManager.GetSection("system.web/membership"), Web.Configuration.MembershipSection)
            Dim colecao As New Web.Security.MembershipProviderCollection()
            Web.Configuration.ProvidersHelper.InstantiateProviders(membros.Providers, colecao, GetType(Web.Security.MembershipProvider))
            Dim tipo = GetType(Web.Security.Membership)
            tipo.GetField("providers", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, colecao)
            tipo.GetField("provider", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, colecao(membros.DefaultProvider))
            GetType(Web.Security.Roles).GetField("config", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, Configuration.ConfigurationManager.GetSection("system.web/roleManager"))
        End If
        ApplicationHelper.GetFromApplication()
    End Sub

    ''' <summary>Runs a command on the database; the values are the parameters @p0, @p1, ...</summary>
    Public Sub Executa(comando As String, ParamArray valores As Object())
        InovarMais.Core.SQL.X(BdItem.Inovar, comando, valores.Select(Function(v, i) InovarMais.Core.SQL.Parameter("p" & i, v)).ToArray())
    End Sub

    ''' <summary>Runs the action; the first window that opens meanwhile and meets the condition goes to the handler.</summary>
    Public Sub AoAbrir(condicao As Func(Of Form, Boolean), trata As Action(Of Form), acao As Action)
        Dim voltas = 0
        Dim falha As Exception = Nothing
        Using relogio As New Timer With {.Interval = 50}
            AddHandler relogio.Tick,
                Sub()
                    voltas += 1
                    Dim janelas = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                    Dim janela = janelas.FirstOrDefault(condicao)
                    If janela IsNot Nothing Then
                        relogio.Stop()
                        Try
                            trata(janela)
                        Catch ex As Exception
                            ' Raised in the dialog's message loop it would open the error box: kept for the test.
                            falha = ex
                            janelas.ForEach(Sub(f) f.Close())
                        End Try
                    ElseIf voltas > 200 Then
                        ' An unexpected window would block the test: close it and let the asserts tell.
                        relogio.Stop()
                        janelas.ForEach(Sub(f) f.Close())
                    End If
                End Sub
            relogio.Start()
            acao()
        End Using
        If falha IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(falha).Throw()
    End Sub

    ''' <summary>The text of the message box (MyMsg) that the action shows, closed at once; Nothing when none opens.</summary>
    Public Function AvisoDe(acao As Action) As String
        Dim texto As String = Nothing
        AoAbrir(Function(f) f.GetType().Name = "MyOwnMessageBox",
                Sub(f)
                    texto = Descendentes(f).OfType(Of TextBox)().First().Text
                    f.Close()
                End Sub, acao)
        Return texto
    End Function

    Public Function Descendentes(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Descendentes(x)))
    End Function

End Module

''' <summary>Rows a test inserts (the first column is each one's key), deleted in reverse when the test ends; one left by a broken run goes first.</summary>
Public Class Linhas

    Private ReadOnly _apagar As New List(Of Tuple(Of String, Object))

    Public Sub Insere(tabela As String, colunas As String, ParamArray valores As Object())
        Dim apaga = $"DELETE FROM {tabela} WHERE {colunas.Split(","c)(0).Trim()} = @p0"
        Executa(apaga, valores(0))
        _apagar.Add(Tuple.Create(apaga, valores(0)))
        Executa($"INSERT INTO {tabela} ({colunas}) VALUES ({String.Join(", ", valores.Select(Function(v, i) "@p" & i))})", valores)
    End Sub

    Public Sub Apaga()
        _apagar.Reverse()
        _apagar.ForEach(Sub(l) Executa(l.Item1, l.Item2))
    End Sub

End Class
