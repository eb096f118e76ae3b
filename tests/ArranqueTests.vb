Imports System.Windows.Forms
Imports InovarDal.QuestionariosCommonObjects

''' <summary>The start's own part: its error handling and the screens of its main window's menu, with the shipped site folder.</summary>
Public Class ArranqueTests
    Implements IDisposable

    ''' <summary>
    ''' The main window every test drives. The constructor builds it and Dispose closes it last.
    ''' </summary>
    Private ReadOnly _janela As JanelaPrincipal

    ''' <summary>The start's sign-in and the module's loading, then its main window.</summary>
    Public Sub New()
        ' JanelaDoArranque supplies the window. xUnit builds a new instance of the class for each
        ' test, so every test starts from its own window.
        _janela = JanelaDoArranque()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Other forms close first and the main window after them. ToList takes a copy because
        ' closing a form removes it from Application.OpenForms, which would change the collection
        ' while it is being walked.
        Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot _janela).ToList().ForEach(Sub(f) f.Close())
        _janela.Close()
    End Sub

    ''' <summary>
    ''' Searches the window's descendants for its only MenuStrip, then for the only top-level item
    ''' with exactly this text; dropdown items are not searched. Single throws on none or two, so a
    ''' renamed or duplicated menu fails the test at once.
    ''' </summary>
    Private Function Menu(texto As String) As ToolStripMenuItem
        Return Descendentes(_janela).OfType(Of MenuStrip)().Single().Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = texto)
    End Function

    ''' <summary>
    ''' Returns the single open form of type T. A second one left open by an earlier step makes
    ''' Single throw, as does none.
    ''' </summary>
    Private Shared Function Aberta(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub Um_erro_na_janela_mostra_se_e_a_janela_fica_aberta()
        ' The Finally detaches Arranque.MostraErro from Application.ThreadException, so the error
        ' handling set up here does not carry into other tests.
        Arranque.TrataErros()
        Try
            ' What Windows Forms does with an exception that a button's click leaves in the message loop.
            Dim texto = AvisoDe(Sub() Application.OnThreadException(New InvalidOperationException("O relatório falhou.")))
            Assert.Contains("O relatório falhou.", texto)
            ' The window is still visible after the warning, so the error did not end the program.
            Assert.True(_janela.Visible)
        Finally
            RemoveHandler Application.ThreadException, AddressOf Arranque.MostraErro
        End Try
    End Sub

    ''' <summary>The manuals search finds a shipped manual by a word of its title and, once the keyword manager saved it, by a keyword.</summary>
    <Fact>
    Public Sub A_pesquisa_de_manuais_acha_pelo_titulo_e_pela_palavra_chave_gravada()
        ' The bytes of the manuals list are read before anything runs, so the Finally can write
        ' the file back after the keyword is saved.
        Dim lista = IO.Path.Combine(Arranque.PastaSite(), "Manuais", "ListaManuais.csv")
        Dim original = IO.File.ReadAllBytes(lista)
        Try
            Menu("Pesquisa de manuais").PerformClick()
            Dim pesquisa = Aberta(Of JPesquisaManuaisAjuda)()
            ' The search itself lives in the embedded control named pma1; the window only hosts
            ' it.
            Dim pma = Controlo(Of ManuaisAjuda.Forms.PesquisarManuaisAjuda)(pesquisa, "pma1")
            ' Types the text into the control's only TextBox and clicks its first Button. It then
            ' returns the ListBox items as strings, so each call gives only that search's results.
            Dim procura = Function(texto As String)
                              Descendentes(pma).OfType(Of TextBox)().Single().Text = texto
                              Descendentes(pma).OfType(Of Button)().First().PerformClick()
                              Return Descendentes(pma).OfType(Of ListBox)().Single().Items.Cast(Of Object)().Select(Function(m) m.ToString()).ToList()
                          End Function
            ' The search word has no accent yet matches the accented title. Equal also requires
            ' that no other shipped manual matches.
            Assert.Equal({"Manual dos questionários"}, procura("questionarios"))
            ' Before the keyword exists "boletim" finds nothing, so the later match can come only
            ' from the saved keyword.
            Assert.Empty(procura("boletim"))

            ' AoAbrir gets a test for the form, the work to do in it, and the action that opens
            ' it. Here the search window's configure button opens the keyword manager.
            AoAbrir(Function(f) TypeOf f Is JGerirCustomKeywordsMA,
                    Sub(gestor)
                        Dim gck = Controlo(Of ManuaisAjuda.Forms.GerirCustomKeywords)(gestor, "gck1")
                        Dim manuais = Descendentes(gck).OfType(Of ListBox)().Single()
                        ' FindIndex gives the position of "Manual das impressões" in the list, so
                        ' the editor opened next edits that manual.
                        manuais.SelectedIndex = manuais.Items.Cast(Of Object)().ToList().FindIndex(Function(m) m.ToString() = "Manual das impressões")
                        ' A nested AoAbrir: the manager's only button opens the editor for the
                        ' selected manual.
                        AoAbrir(Function(f) TypeOf f Is JEditarCustomKeywordsDoManual,
                                Sub(editor)
                                    Dim eck = Controlo(Of ManuaisAjuda.Forms.EditarCustomKeywords)(editor, "eck1")
                                    Descendentes(eck).OfType(Of TextBox)().Single().Text = "boletim"
                                    ' The editor's first button adds the typed keyword; btGravar
                                    ' then saves the list.
                                    Descendentes(eck).OfType(Of Button)().First().PerformClick()
                                    Controlo(Of Button)(editor, "btGravar").PerformClick()
                                End Sub,
                                Sub() Descendentes(gck).OfType(Of Button)().Single().PerformClick())
                        ' Saving in the manager keeps the keyword. Closing it leaves the search
                        ' window to run the last search.
                        Controlo(Of Button)(gestor, "btGravar").PerformClick()
                        gestor.Close()
                    End Sub,
                    Sub() Controlo(Of Button)(pesquisa, "btConfigurarCKW").PerformClick())
            ' Now "boletim" finds exactly the manual that got the keyword.
            Assert.Equal({"Manual das impressões"}, procura("boletim"))
        Finally
            IO.File.WriteAllBytes(lista, original)
        End Try
    End Sub

    ''' <summary>A questionnaire built in the builder is kept, offered by the menu, reopened with its question and previewed.</summary>
    <Fact>
    Public Sub O_questionario_construido_fica_gravado_reabre_e_pre_visualiza()
        Const Nome = "Inquérito Arranque"
        ' Any row left under this name by an earlier run is removed. The same delete runs in the
        ' Finally, so reruns start alike.
        Executa("DELETE FROM questionario WHERE nome = @p0", Nome)
        Try
            Dim questionarios = Menu("Questionários")
            ' The first dropdown item opens the creation dialog, which names and saves the
            ' questionnaire.
            AoAbrir(Function(f) TypeOf f Is QBuilderCriarQuestionario,
                    Sub(f)
                        Controlo(Of TextBox)(f, "txtNome").Text = Nome
                        Controlo(Of Button)(f, "btnGravar").PerformClick()
                    End Sub,
                    Sub() questionarios.DropDownItems(0).PerformClick())
            ' The builder is found by a title that ends with the name. Single requires exactly one
            ' such window to be open.
            Dim construtor = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text.EndsWith(Nome))
            AoAbrir(Function(f) TypeOf f Is QbuilderPerguntaDependente,
                    Sub(f)
                        ' Fills section, text and answer type, then adds each option through the
                        ' text box and add button before saving.
                        Controlo(Of ComboBox)(f, "cbxSeccao").Text = "Família"
                        Controlo(Of TextBox)(f, "txtPergunta").Text = "Quantos irmãos tem?"
                        Dim tipo = Controlo(Of ComboBox)(f, "cbxTipoDeReposta")
                        ' FindStringExact gives the index of the entry whose text is exactly
                        ' "Radiobutton".
                        tipo.SelectedIndex = tipo.FindStringExact("Radiobutton")
                        For Each opcao In {"Nenhum", "Um ou mais"}
                            Controlo(Of TextBox)(f, "txtAdicionaOpcao").Text = opcao
                            Controlo(Of Button)(f, "btnAdicionaOpcao").PerformClick()
                        Next
                        Controlo(Of Button)(f, "btnGravar").PerformClick()
                    End Sub,
                    Sub() Controlo(Of Button)(construtor, "btnAddPergunta").PerformClick())
            ' Closing the builder leaves the title lookup after the menu click only the reopened
            ' window to find.
            construtor.Close()

            questionarios.ShowDropDown()
            ' Finding the item by its exact text shows the questionnaire was saved and is offered
            ' by the menu. The dropdown is open around the click and hidden after it.
            questionarios.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = Nome).PerformClick()
            questionarios.HideDropDown()
            construtor = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text.EndsWith(Nome))
            ' The configuration list has exactly one row, and its second column holds the
            ' question's text.
            Assert.Equal("Quantos irmãos tem?", Controlo(Of ListView)(construtor, "lvConfig").Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
            Dim vistas As List(Of String) = Nothing
            AoAbrir(Function(f) TypeOf f Is QJQuestionarioViewer,
                    Sub(f)
                        ' Collects GroupBox and RadioButton texts in descendant order. The
                        ' expected section-then-options order therefore rests on how Descendentes
                        ' walks the controls.
                        vistas = Descendentes(f).Where(Function(c) TypeOf c Is GroupBox OrElse TypeOf c Is RadioButton).Select(Function(c) c.Text).ToList()
                        f.Close()
                    End Sub,
                    Sub() Controlo(Of Button)(construtor, "bntPreview").PerformClick())
            Assert.Equal({"Família", "Nenhum", "Um ou mais"}, vistas)
        Finally
            Executa("DELETE FROM questionario WHERE nome = @p0", Nome)
        End Try
    End Sub

    ''' <summary>
    ''' The preview of a questionnaire with a question of each type that the builder offers (list, options, checks, text)
    ''' shows each question's text whole above its answers, and each answer, where the user sees it; the options and checks
    ''' questions' texts run over more than one line. The builder's buttons read.
    ''' </summary>
    <Fact>
    Public Sub A_pre_visualizacao_mostra_cada_pergunta_com_as_suas_respostas()
        Const Nome = "Inquérito aos pais"
        ' Builds a question whose options get index-based IDs and orders from 0. For example,
        ' pergunta(2, ..., {"Sim","Não"}) gives ID "P2" with options "P2O0" and "P2O1".
        Dim pergunta = Function(ordem As Integer, texto As String, tipo As QTipoDeResposta, opcoes As String())
                           Dim p As New QPergunta With {.ID = "P" & ordem, .Texto = texto, .Seccao = "Família", .Ordem = ordem, .TipoDeResposta = tipo}
                           p.OpcoesDeResposta.AddRange(opcoes.Select(Function(o, i) New QOpcaoResposta With {.ID = p.ID & "O" & i, .Valor = o, .Ordem = i}))
                           Return p
                       End Function
        ' All four questions share one section, so the preview shows them together under
        ' "Família".
        Dim familia As New QSeccao With {.Nome = "Família", .Ordem = 1}
        familia.Perguntas.AddRange({
            pergunta(1, "Quantos irmãos tem?", QTipoDeResposta.SimplesEscolha, {"Nenhum", "Um ou mais"}),
            pergunta(2, "Considera que a escola informa os encarregados de educacao de forma clara e atempada sobre as atividades, as avaliacoes, as visitas de estudo e as reunioes do ano letivo?", QTipoDeResposta.Radiobutton, {"Sim", "Não"}),
            pergunta(3, "Que transportes usa para vir para a escola e voltar para casa, nos dias de aulas e nos dias em que há atividades fora do horário, contando todos os que usa?", QTipoDeResposta.Checklist, {"Autocarro", "Comboio", "A pé"}),
            pergunta(4, "Observações", QTipoDeResposta.Unik, {})})
        Dim q As New QQuestionario()
        q.Seccoes.Add(familia)
        Executa("DELETE FROM questionario WHERE nome = @p0", Nome)
        Try
            ' The questionnaire is saved and opened directly rather than through the menu. The
            ' builder window comes back from AbreQuestionario.
            Dim construtor = EcrasDoMenu.AbreQuestionario(Nome, EcrasDoMenu.GravaQuestionario(Nome, q))
            ' Only the visible buttons among the four names are checked. The button's text is the
            ' failure message, so a failed check names the button.
            For Each botao In {"btnAddPergunta", "bntPreview", "btnConfig", "btnAddPerguntaInfo"}.Select(Function(n) Controlo(Of Button)(construtor, n)).Where(Function(b) b.Visible)
                Assert.True(LegendaLegivel(botao), botao.Text)
            Next
            ' Problems are gathered instead of failing at the first one, and a single assertion
            ' reports them all.
            Dim falhas As New List(Of String)
            AoAbrir(Function(f) TypeOf f Is QJQuestionarioViewer,
                    Sub(f)
                        Dim controlos = Descendentes(f).ToList()
                        ' Shown: visible, not zero-size and inside its parent's client area, up to the window.
                        Dim mostrado = Function(c As Control)
                                           Dim x = c
                                           While x IsNot f
                                               If Not x.Visible OrElse x.Width <= 0 OrElse x.Height <= 0 OrElse Not x.Parent.ClientRectangle.Contains(x.Bounds) Then Return False
                                               x = x.Parent
                                           End While
                                           Return True
                                       End Function
                        ' Gives the control's top in the window's client coordinates. Going
                        ' through screen coordinates makes nesting depth irrelevant.
                        Dim topo = Function(c As Control) f.PointToClient(c.PointToScreen(Drawing.Point.Empty)).Y
                        For Each p In familia.Perguntas
                            ' The label whose trimmed text is the question's text. SingleOrDefault
                            ' gives Nothing when there is none and throws when two match.
                            Dim texto = controlos.OfType(Of Label)().SingleOrDefault(Function(l) l.Text.Trim() = p.Texto)
                            ' Without a shown label the answers cannot be placed against it, so
                            ' that question's remaining checks are skipped.
                            If texto Is Nothing OrElse Not mostrado(texto) Then falhas.Add("texto: " & p.Texto) : Continue For
                            ' Measures the text word-wrapped to the label's width with unbounded
                            ' height. If it needs three lines and the label is only two lines
                            ' high, the text is reported as cut.
                            If TextRenderer.MeasureText(texto.Text, texto.Font, New Drawing.Size(texto.Width, Integer.MaxValue), TextFormatFlags.WordBreak Or TextFormatFlags.NoPadding).Height > texto.Height Then falhas.Add("texto cortado: " & p.Texto)
                            Dim respostas As IEnumerable(Of Control)
                            If p.TipoDeResposta = QTipoDeResposta.SimplesEscolha Then
                                ' The list is the one ComboBox with as many items as the question
                                ' has options. Its displayed items must equal the option values in
                                ' the same order.
                                Dim lista = controlos.OfType(Of ComboBox)().Single(Function(c) c.Items.Count = p.OpcoesDeResposta.Count)
                                If Not p.OpcoesDeResposta.Select(Function(o) o.Valor).SequenceEqual(lista.Items.Cast(Of Object)().Select(Function(i) lista.GetItemText(i))) Then falhas.Add("opções: " & p.Texto)
                                respostas = {lista}
                            ElseIf p.TipoDeResposta = QTipoDeResposta.Unik Then
                                ' Free-text answers are the single multiline TextBox.
                                respostas = {controlos.OfType(Of TextBox)().Single(Function(c) c.Multiline)}
                            Else
                                ' Finds one ButtonBase, radio or check, per option by its text. A
                                ' missing one stays Nothing and is reported below.
                                respostas = p.OpcoesDeResposta.Select(Function(o) controlos.OfType(Of ButtonBase)().SingleOrDefault(Function(b) b.Text = o.Valor)).ToList()
                            End If
                            For Each r In respostas
                                If r Is Nothing OrElse Not mostrado(r) Then
                                    ' r?.Text gives Nothing for a missing control, and the
                                    ' concatenation treats it as empty text.
                                    falhas.Add("resposta: " & p.Texto & " " & r?.Text)
                                ElseIf topo(r) < topo(texto) + texto.Height Then
                                    falhas.Add("resposta acima do texto: " & p.Texto & " " & r.Text)
                                End If
                            Next
                        Next
                        ' On any failure, every control's type, text, bounds, dock, visibility and
                        ' parent client area are appended, so the message shows the layout.
                        If falhas.Any() Then falhas.AddRange(controlos.Select(Function(c) $"{c.GetType().Name} '{c.Text}' {c.Bounds} dock={c.Dock} vis={c.Visible} em {c.Parent.GetType().Name} {c.Parent.ClientRectangle}"))
                        f.Close()
                    End Sub,
                    Sub() Controlo(Of Button)(construtor, "bntPreview").PerformClick())
            ' The builder closes before the assertion, so a failure does not leave it open.
            construtor.Close()
            Assert.True(falhas.Count = 0, String.Join(Environment.NewLine, falhas))
        Finally
            Executa("DELETE FROM questionario WHERE nome = @p0", Nome)
        End Try
    End Sub

End Class
