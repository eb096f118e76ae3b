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

    ''' <summary>The start's sign-in and the module's loading (Prepara as Arranque.Carrega), then its main window, shown.</summary>
    Public Function JanelaDoArranque() As JanelaPrincipal
        Prepara()
        Arranque.EntraUtilizador()
        Vars.Variaveis.CarregaSessionHelper()
        Dim janela As New JanelaPrincipal()
        janela.Show()
        Return janela
    End Function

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

    ''' <summary>Lets the windows work (their messages and timers) for the seconds, or until the condition (when given) holds.</summary>
    Public Sub Aguarda(segundos As Double, Optional feito As Func(Of Boolean) = Nothing)
        Dim ate = Now.AddSeconds(segundos)
        While (feito Is Nothing OrElse Not feito()) AndAlso Now < ate
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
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

    ''' <summary>
    ''' Whether the user reads the button's caption on the screen: its colour stands out from the fill behind it at
    ''' least twice in luminance contrast (the bar's yellow on dark grey: 2.2; white on the window's white: 1) and
    ''' it is as wide as its text drawn whole on one line.
    ''' </summary>
    Public Function LegendaLegivel(b As ButtonBase) As Boolean
        b.FindForm().Refresh()
        Application.DoEvents()
        Dim tinta = Function(imagem As Drawing.Bitmap, fundo As Drawing.Color, x As Integer) Enumerable.Range(2, imagem.Height - 4).Select(Function(y) imagem.GetPixel(x, y)).Any(Function(p) Math.Abs(CInt(p.R) - fundo.R) + Math.Abs(CInt(p.G) - fundo.G) + Math.Abs(CInt(p.B) - fundo.B) > 100)
        Dim largura = Function(imagem As Drawing.Bitmap, fundo As Drawing.Color)
                          Dim colunas = Enumerable.Range(2, imagem.Width - 4).Where(Function(x) tinta(imagem, fundo, x)).ToList()
                          Return If(colunas.Any(), colunas.Last() - colunas.First() + 1, 0)
                      End Function
        Dim luz = Function(c As Drawing.Color) {c.R, c.G, c.B}.Select(Function(v) If(v / 255 <= 0.03928, v / 255 / 12.92, ((v / 255 + 0.055) / 1.055) ^ 2.4)).Zip({0.2126, 0.7152, 0.0722}, Function(v, p) v * p).Sum() + 0.05
        Using ecra As New Drawing.Bitmap(b.Width, b.Height), texto As New Drawing.Bitmap(b.Width * 3, b.Height)
            Using g = Drawing.Graphics.FromImage(ecra)
                g.CopyFromScreen(b.PointToScreen(Drawing.Point.Empty), Drawing.Point.Empty, b.Size)
            End Using
            Dim fundo = ecra.GetPixel(3, 3)
            Using g = Drawing.Graphics.FromImage(texto)
                g.Clear(fundo)
                TextRenderer.DrawText(g, b.Text, b.Font, New Drawing.Point(4, 0), b.ForeColor, TextFormatFlags.NoPadding)
            End Using
            Return Math.Max(luz(fundo), luz(b.ForeColor)) / Math.Min(luz(fundo), luz(b.ForeColor)) >= 2 AndAlso Math.Abs(largura(ecra, fundo) - largura(texto, fundo)) <= 1
        End Using
    End Function

    Public Function Descendentes(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Descendentes(x)))
    End Function

    ''' <summary>The form's first control of the type with the name.</summary>
    Public Function Controlo(Of T As Control)(f As Form, nome As String) As T
        Return Descendentes(f).OfType(Of T)().First(Function(c) c.Name = nome)
    End Function

    ''' <summary>The PDF format chosen in the dialog.</summary>
    Public Sub EmPdf(f As Form)
        Descendentes(f).OfType(Of RadioButton)().Single(Function(r) r.Name = "rbtPDF").Checked = True
    End Sub

    ''' <summary>
    ''' Clicks the bulk button (diplomas, certificates): in its dialog the student's row is ticked, PDF chosen and the
    ''' print clicked; the PDF (named as the pattern says) that lands meanwhile in the downloads folder is waited for,
    ''' read and deleted. Its text; Nothing when no file came.
    ''' </summary>
    Public Function DescarregaEmMassa(botao As Type, dialogo As Type, Optional padrao As String = "*.pdf") As String
        Dim pasta = InovarMais.Core.Web.Downloads.DownloadFolder()
        Dim desde = Now.AddSeconds(-1)
        Dim ficheiro As String = Nothing
        Try
            AoAbrir(Function(f) dialogo.IsInstanceOfType(f),
                    Sub(f)
                        Controlo(Of DataGridView)(f, "dg").Rows.Cast(Of DataGridViewRow)().First(Function(r) CInt(r.Tag) = AlunoNaTurma.Id).Cells(0).Value = True
                        EmPdf(f)
                        Controlo(Of Button)(f, "btnPrint").PerformClick()
                        Dim ate = Now.AddSeconds(20)
                        While ficheiro Is Nothing AndAlso Now < ate
                            Application.DoEvents()
                            Threading.Thread.Sleep(20)
                            ficheiro = IO.Directory.GetFiles(pasta, padrao).FirstOrDefault(Function(x) IO.File.GetLastWriteTime(x) >= desde)
                        End While
                        f.Close()
                    End Sub,
                    Sub() JanelaPrincipal.NovoBotao(botao).Print(False))
            Return If(ficheiro Is Nothing, Nothing, Impresso.TextoDoPdf(IO.File.ReadAllBytes(ficheiro)))
        Finally
            If ficheiro IsNot Nothing Then IO.File.Delete(ficheiro)
        End Try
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
