Namespace DadosComuns

    ''' <summary>
    ''' The school data that every report prints in its heading: the name, the company and licence
    ''' lines and the logos, as the program's loading sets them.
    ''' </summary>
    Public NotInheritable Class Escola

        Private Sub New()
        End Sub

        Public Shared Property Nome As String
        Public Shared Property Empresa As String
        Public Shared Property EscolaLicenciada As String
        Public Shared Property AjustarLogotiposComMuitaInformacao As Boolean
        Public Shared Property LogotipoDireita As Byte()
        Public Shared Property LogotipoEsquerda As Byte()
        Public Shared Property LogotipoMinisterioEducacao As Byte()
        Public Shared Property LogotipoMinisterioTrabalho As Byte()
        Public Shared Property LogotipoImagemRodape As Byte()
        Public Shared Property LogotipoSoMinisterioEducacao As Byte()
        Public Shared Property LogotipoSoMinisterioTrabalho As Byte()

    End Class

End Namespace
