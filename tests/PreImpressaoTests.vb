Imports System.Windows.Forms

Public Class PreImpressaoTests

    ''' <summary>Opens the options dialog for the option and hands its panels to the check, then closes it.</summary>
    Private Shared Sub NoDialogo(opcao As PrePrint.Opcao, verifica As Action(Of Form, List(Of Control)), Optional acao As Action(Of PrePrintDTO) = Nothing)
        ' The dialog is matched by its type, so other windows that open during the call never
        ' reach the check.
        AoAbrir(Function(f) TypeOf f Is JEscolhePreImpressaoOpcoes,
                Sub(f)
                    ' The panels are the dialog's WebGUI user controls. Their type names are what
                    ' the option test compares, so an option that shows no panel gives an empty
                    ' list.
                    Dim paineis = Descendentes(f).OfType(Of Gizmox.WebGUI.Forms.UserControl)().Cast(Of Control)().ToList()
                    verifica(f, paineis)
                    ' The check may already have closed the dialog, for example through its save
                    ' button. It is closed here only if it is still open.
                    If Not f.IsDisposed Then f.Close()
                End Sub,
                Sub() PrePrint.Open(If(acao, Sub(o)
                                             End Sub), opcao))
    End Sub

    <Fact>
    Public Sub Open_devolve_as_opcoes_do_painel_ComFaltas_desmarcado()
        ' Each test builds a fresh context first, because the dialogs and settings below read from
        ' it.
        Arranque.CriaContexto()
        Dim opcoes As PrePrintDTO = Nothing

        NoDialogo(PrePrint.Opcao.ComFaltas,
                  Sub(dialogo, paineis)
                      ' The ComFaltas panel holds exactly one checkbox. Unticking it before saving
                      ' must turn up as False in the DTO passed to the callback.
                      Descendentes(paineis.OfType(Of PreImpressao_ComFaltas)().Single()).OfType(Of CheckBox)().Single().Checked = False
                      Descendentes(dialogo).OfType(Of Button)().Single(Function(b) b.Name = "btnSave").PerformClick()
                  End Sub, Sub(o) opcoes = o)

        Assert.False(opcoes.ComFaltas)
    End Sub

    ''' <summary>With the school's GravaPrePrint setting on, the options chosen are logged (logimpressao) and still handed to the button.</summary>
    <Fact>
    Public Sub Open_regista_as_opcoes_com_GravaPrePrint()
        Arranque.CriaContexto()
        ' Rows under this fixed key are counted before and after, so the test checks for exactly
        ' one new row whatever earlier runs left behind.
        Dim registos = Function() CInt(InovarMais.Core.SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, "SELECT count(*) FROM logimpressao WHERE chave = '2A32F408-22C3-4DA1-B5B4-CF0F00B28F2B'").Rows(0)(0))
        Dim antes = registos()
        Dim opcoes As PrePrintDTO = Nothing

        ApplicationHelper.GetFromApplication().GravaPrePrint = True
        Try
            NoDialogo(PrePrint.Opcao.ComFaltas,
                      Sub(dialogo, paineis) Descendentes(dialogo).OfType(Of Button)().Single(Function(b) b.Name = "btnSave").PerformClick(),
                      Sub(o) opcoes = o)
        Finally
            ' The setting is switched off again in Finally, even if the dialog fails, so later
            ' tests do not write log rows.
            ApplicationHelper.GetFromApplication().GravaPrePrint = False
        End Try

        Assert.NotNull(opcoes)
        Assert.Equal(antes + 1, registos())
    End Sub

    <Theory>
    <InlineData(PrePrint.Opcao.LegendaFolhaSeparada, "PreImpressao_SimNao")>
    <InlineData(PrePrint.Opcao.ComAnexos, "")>
    Public Sub Open_mostra_o_painel_que_a_opcao_pede(opcao As PrePrint.Opcao, painel As String)
        Arranque.CriaContexto()
        Dim nomes As String = Nothing

        ' For LegendaFolhaSeparada the joined names read "PreImpressao_SimNao". For ComAnexos no
        ' panel is shown, and the join of an empty list gives "".
        NoDialogo(opcao, Sub(dialogo, paineis) nomes = String.Join(",", paineis.Select(Function(p) p.GetType().Name)))

        Assert.Equal(painel, nomes)
    End Sub

    ''' <summary>The levels that one user's report offers in the levels panel stay in that user's session: another user's panel offers every level.</summary>
    <Theory>
    <InlineData(PrePrint.Opcao.NivelEnsinoEB012)>
    <InlineData(PrePrint.Opcao.NivelEnsino)>
    Public Sub Niveis_de_outra_sessao_nao_passam_ao_painel(opcao As PrePrint.Opcao)
        Arranque.CriaContexto()
        PreImpressao_NivelEnsinoEB012.SetAvailableLevels({InovarServices.EnsinoBasico.NivelEnsino.Profissional})
        PreImpressao_NivelEnsino.SetAvailableLevels({InovarServices.EnsinoBasico.NivelEnsino.Profissional})
        ' The second context starts another session, so the Profissional-only levels set above
        ' belong to the previous one.
        Arranque.CriaContexto()
        Dim linhas = 0

        ' Grid rows and checked-list items are summed across the whole dialog, so the count holds
        ' whichever control the panel uses to offer levels.
        NoDialogo(opcao, Sub(dialogo, paineis) linhas = Descendentes(dialogo).OfType(Of DataGridView)().Sum(Function(g) g.Rows.Count) +
                                                        Descendentes(dialogo).OfType(Of CheckedListBox)().Sum(Function(c) c.Items.Count))

        Assert.True(linhas > 2, linhas.ToString())
    End Sub

End Class
