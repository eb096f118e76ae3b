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

End Class
