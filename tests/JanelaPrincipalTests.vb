Imports System.Windows.Forms

''' <summary>The start's main window doing the host's part with what the buttons of its bars hand on.</summary>
Public Class JanelaPrincipalTests

    ''' <summary>A report that a button of the bar publishes instead of sending it (EB228's spreadsheet) lands in the download folder.</summary>
    <Fact>
    Public Sub Relatorio_publicado_por_um_botao_da_barra_chega_a_pasta_de_downloads()
        Dim ficheiro = IO.Path.Combine(JanelaPrincipal.PastaDownloads(), "EB228.xlsx")
        IO.File.Delete(ficheiro)
        Using janela = JanelaDoArranque()
            Descendentes(janela).OfType(Of EB228)().Single().PerformClick()
            Aguarda(20, Function() IO.File.Exists(ficheiro))
        End Using
        Assert.True(IO.File.Exists(ficheiro))
        IO.File.Delete(ficheiro)
    End Sub

    ''' <summary>A follow-up of background work that fails on the UI thread raises the thread's error, as the host's message loop did.</summary>
    <Fact>
    Public Sub Falha_do_seguimento_do_trabalho_em_fundo_chega_ao_erro_da_janela()
        Prepara()
        Dim falha As Exception = Nothing
        Dim trata As Threading.ThreadExceptionEventHandler = Sub(s, e) falha = e.Exception
        AddHandler Application.ThreadException, trata
        Try
            Using janela As New Form()
                janela.Show()
                Call New ASyncTask().Run(Sub()
                                         End Sub, Sub() Throw New InvalidOperationException("seguimento"))
                Aguarda(10, Function() falha IsNot Nothing)
            End Using
        Finally
            RemoveHandler Application.ThreadException, trata
        End Try
        Assert.Equal("seguimento", falha?.Message)
    End Sub

    ''' <summary>The bars of the start's window take the dark grey of their style, under the buttons' labels, which read whole.</summary>
    <Fact>
    Public Sub As_barras_da_janela_ficam_cinzento_escuro()
        Using janela = JanelaDoArranque()
            Dim barras = Descendentes(janela).OfType(Of BarraImpressoesBasico)().ToList()
            Assert.Equal(2, barras.Count)
            For Each barra In barras
                Dim pagina = DirectCast(barra.Parent, TabPage)
                DirectCast(pagina.Parent, TabControl).SelectedTab = pagina
                Assert.Equal(Drawing.Color.DarkGray, barra.BackColor)
            Next
            For Each nome In {"EB019", "CEF002"}
                Dim botao = Descendentes(janela).OfType(Of Button)().First(Function(b) b.Text = nome)
                Dim pagina = DirectCast(barras.First(Function(b) b.Contains(botao)).Parent, TabPage)
                DirectCast(pagina.Parent, TabControl).SelectedTab = pagina
                Assert.True(LegendaLegivel(botao), nome)
            Next
        End Using
    End Sub

End Class
