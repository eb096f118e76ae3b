''' <summary>
''' Checks that MyMsg.W, after CriaContexto, shows its warning with the given count put in place.
''' </summary>
Public Class AvisosTests

    <Fact>
    Public Sub W_mostra_o_texto_do_aviso_com_os_valores_no_lugar()
        Arranque.CriaContexto()
        Assert.Equal("Foram importados 12 registo(s) com sucesso.", AvisoDe(Sub() MyMsg.W(MyMsg.MyWarnings.ForamImportadosXRegistosComSucesso, "12")))
    End Sub

End Class
