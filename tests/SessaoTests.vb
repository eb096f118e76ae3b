Imports System.Windows.Forms

Public Class SessaoTests

    <Fact>
    Public Sub EB020Session_guarda_o_requerimento_na_sessao_e_volta_ao_texto_por_omissao()
        Arranque.CriaContexto()
        Assert.Equal("anulação da matricula", EB020Session.Requerimento)
        EB020Session.Requerimento = "transferência"
        Assert.Equal("transferência", EB020Session.Requerimento)
        EB020Session.Requerimento = Nothing
        Assert.Equal("anulação da matricula", EB020Session.Requerimento)
    End Sub

    ''' <summary>
    ''' The level, year and class of the shipped school ticked with the mouse in the main window's selector (the
    ''' grid raises the tick later on the UI thread) reach the session: CT3 prints the class and counts its two students.
    ''' </summary>
    <Fact>
    Public Sub Turma_marcada_no_seletor_da_janela_principal_chega_ao_CT3()
        Using janela = JanelaDoArranque()
            Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            For Each passo In {("dgNiveis", "1.º Ciclo"), ("dgAnos", "1.º Ano"), ("dgTurmas", "1A (1.º Ano)")}
                Dim grelha = Controlo(Of DataGridView)(janela, passo.Item1)
                Dim linha As DataGridViewRow = Nothing
                Aguarda(5, Function()
                               linha = grelha.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) CStr(r.Cells(1).Value) = passo.Item2)
                               Return linha IsNot Nothing
                           End Function)
                ' The left button pressed and let go on the row's check box, as the window gets it from the screen.
                Dim caixa = grelha.GetCellDisplayRectangle(0, linha.Index, False)
                Dim ponto = New IntPtr((caixa.Y + caixa.Height \ 2) << 16 Or (caixa.X + caixa.Width \ 2))
                wndProc.Invoke(grelha, {Message.Create(grelha.Handle, &H201, New IntPtr(1), ponto)})
                wndProc.Invoke(grelha, {Message.Create(grelha.Handle, &H202, IntPtr.Zero, ponto)})
            Next
            Aguarda(5, Function() Descendentes(janela).OfType(Of ListBox)().Single(Function(l) Not TypeOf l Is CheckedListBox).Items.Count = 2)
        End Using

        Dim texto = BotoesEB169AteEB231Tests.Imprime(JanelaPrincipal.NovoBotao(GetType(CT3)))

        Assert.Contains("Turma: 1.º1A", texto)
        Assert.Contains("Alunos: 2", texto)
    End Sub

End Class
