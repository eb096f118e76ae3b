Imports System.ComponentModel

Namespace InovarDal.DALIDENT

    ''' <summary>
    ''' The types of identity document, by their key (IdentAluno.Id_TipoDocIdent, table
    ''' z_tipoidentificacao), with the name printed for each.
    ''' </summary>
    Public Enum TipoIdentificacaoEnum
        <Description("Bilhete de Identidade")> BilheteIdentidade = 1
        <Description("Cédula Pessoal")> CedulaPessoal = 2
        <Description("Passaporte")> Passaporte = 3
        <Description("Autorização de Residência")> AutorizacaoResidencia = 4
        <Description("Cartão do Cidadão")> CartaoCidadao = 5
    End Enum

End Namespace
