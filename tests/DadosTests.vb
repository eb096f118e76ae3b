Imports System.IO
Imports System.IO.Compression

Public Class DadosTests

    <Fact>
    Public Sub Zip_da_aos_nomes_repetidos_um_sufixo_e_guarda_cada_conteudo()
        ' Each name is paired with a one-byte stream holding its index (0, 1, 2), so the content
        ' check shows which stream went to which entry.
        Dim paginas = {"notas", "notas", "faltas"}.Select(Function(n, i) Tuple.Create(n, CType(New MemoryStream({CByte(i)}), Stream))).ToList()

        ' The extension argument is appended to every entry name.
        Dim zip = EnsinoBasico.Zip.CompressStreamsToByteArray(paginas, ".pdf")

        Using arquivo As New ZipArchive(New MemoryStream(zip))
            ' Entries keep the input order. Only the second "notas" gets a suffix, "(1)", and the
            ' distinct "faltas" keeps its plain name.
            Assert.Equal({"notas.pdf", "notas(1).pdf", "faltas.pdf"}, arquivo.Entries.Select(Function(e) e.FullName))
            Assert.Equal({0, 1, 2}, arquivo.Entries.Select(Function(e) e.Open().ReadByte()))
        End Using
    End Sub

    <Fact>
    Public Sub Zip_da_a_cada_nome_repetido_um_sufixo_seu()
        ' With three equal names the counter must rise per repeat, giving "(1)" then "(2)", not
        ' "(1)" twice.
        Dim paginas = {"notas", "notas", "notas"}.Select(Function(n, i) Tuple.Create(n, CType(New MemoryStream({CByte(i)}), Stream))).ToList()

        Using arquivo As New ZipArchive(New MemoryStream(EnsinoBasico.Zip.CompressStreamsToByteArray(paginas, ".pdf")))
            Assert.Equal({"notas.pdf", "notas(1).pdf", "notas(2).pdf"}, arquivo.Entries.Select(Function(e) e.FullName))
        End Using
    End Sub

    <Fact>
    Public Sub Zip_com_password_cifra_o_json_e_guarda_os_acentos()
        Dim zip As New EnsinoBasico.Zip()
        zip.AddAsJsonToZip("{""Nome"":""Conceição""}", "aluno.json")

        ' SharpZipLib reads the encrypted entry. Password must be set before GetInputStream can
        ' decrypt it.
        Using arquivo As New ICSharpCode.SharpZipLib.Zip.ZipFile(New MemoryStream(zip.RetornaZipComPassWord("segredo")))
            arquivo.Password = "segredo"
            Dim entrada = arquivo.GetEntry("aluno.json")
            Assert.True(entrada.IsCrypted)
            ' Reading as UTF-8 checks that the accented characters survive the JSON entry
            ' unchanged.
            Assert.Equal("{""Nome"":""Conceição""}", New StreamReader(arquivo.GetInputStream(entrada), Text.Encoding.UTF8).ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub ProcessoValido_aceita_o_processo_de_um_aluno_e_avisa_de_um_que_ninguem_tem()
        Arranque.CriaContexto()
        ' Student key 9001 carries process number 90017. The test then uses 90018 as the number
        ' that no row is given.
        Executa("INSERT INTO identaluno (pk_identaluno, nome, numeroprocesso) VALUES (@p0, 'Aluno de teste', @p1)", 9001, 90017)
        Try
            ' AvisoDe returns Nothing when no message box opens, so the valid number must pass
            ' without showing any warning.
            Assert.Null(AvisoDe(Sub() Assert.True(Utils.ProcessoValido(90017, True))))
            Assert.Equal("Processo inválido.", AvisoDe(Sub() Assert.False(Utils.ProcessoValido(90018, True))))
        Finally
            Executa("DELETE FROM identaluno WHERE pk_identaluno = @p0", 9001)
        End Try
    End Sub

End Class
