Namespace InovarProfissionalDAL.DAL

    Partial Public Class UtilService

        ''' <summary>A full name reduced to the first and the last name, each word capitalised: "ANA MARIA DA SILVA" gives "Ana Silva".</summary>
        Public Function ReduzNomeEColocaPriLetraMaiuscula(nome As String) As String
            Dim partes = If(nome, "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If partes.Length = 0 Then Return ""
            Dim reduzido = If(partes.Length = 1, partes(0), partes(0) & " " & partes(partes.Length - 1))
            Return ToProperCase(reduzido)
        End Function

    End Class

End Namespace
