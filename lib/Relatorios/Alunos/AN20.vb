' Layout family Relatorios.Alunos.AN20: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN20

    ''' <summary>
    ''' Single record with the AN20 report's data, passed over by SetConstrutor. Most members are
    ''' String; Escola is Object, DataNascimento is Date, three flags are Boolean, and NIF, NIFMae,
    ''' NIFPai and NumProcesso are Integer.
    ''' </summary>
    Public Class Construtor

        Public Property ArquivoIdentificacao As String
        Public Property CC As String
        Public Property CodigoPostal As String
        Public Property CodPostalEE As String
        Public Property CodPostalMae As String
        Public Property CodPostalPai As String
        ''' <summary>
        ''' Date rather than String or Object, so an unset value reads as 1/1/0001 instead of
        ''' Nothing and any text formatting happens after it leaves this class.
        ''' </summary>
        Public Property DataNascimento As Date
        Public Property EMAIL As String
        Public Property EmailEE As String
        Public Property EmailMae As String
        Public Property EmailPai As String
        Public Property EntidadePatronalMae As String
        Public Property EntidadePatronalPai As String
        Public Property Escola As Object
        ''' <summary>
        ''' ExibirDeslocacao, ImprimeRelatorioEB008a and ImprimirAssEE are Boolean and default to
        ''' False, so each stays off unless the caller sets it to True.
        ''' </summary>
        Public Property ExibirDeslocacao As Boolean
        Public Property GrauParentescoEE As String
        Public Property IDRelatorio As String
        Public Property ImprimeRelatorioEB008a As Boolean
        Public Property ImprimirAssEE As Boolean
        Public Property Nacionalidade As String
        Public Property NacionalidadeEE As String
        Public Property NacionalidadeMae As String
        Public Property NacionalidadePai As String
        Public Property Naturalidade As String
        Public Property NaturalidadeEE As String
        Public Property NaturalidadeMae As String
        Public Property NaturalidadePai As String
        ''' <summary>
        ''' NIF, NIFMae and NIFPai are Integer while NIFEE is String, so the first three read 0 when
        ''' unset, drop any leading zeros and cannot exceed 2,147,483,647, whereas NIFEE keeps
        ''' exactly the text it is given.
        ''' </summary>
        Public Property NIF As Integer
        Public Property NIFEE As String
        Public Property NIFMae As Integer
        Public Property NIFPai As Integer
        Public Property Nome As String
        Public Property NomeEE As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumBeneficiario As String
        Public Property NumCedula As String
        Public Property NumCGA As String
        Public Property NumPassaporte As String
        ''' <summary>
        ''' Integer, so an unset NumProcesso reads as 0.
        ''' </summary>
        Public Property NumProcesso As Integer
        Public Property NumSS As String
        Public Property Obs As String
        Public Property ProfissaoEE As String
        Public Property ProfissaoMae As String
        Public Property ProfissaoPai As String
        Public Property Residencia As String
        Public Property ResidenciaEE As String
        Public Property ResidenciaMae As String
        Public Property ResidenciaPai As String
        Public Property Sexo As String
        Public Property SiglaDoc As String
        Public Property SistemaSaude As String
        Public Property TCEC As String
        Public Property Telefone As String
        Public Property TelefoneEE As String
        Public Property TelefoneMae As String
        Public Property TelefonePai As String
        Public Property Telemovel As String
        Public Property TIEC As String
        Public Property Validade As String
    End Class

    ''' <summary>
    ''' Relatorio has only the parameterless constructor, so its record arrives only through
    ''' SetConstrutor.
    ''' </summary>
    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN20"
            DocumentName = "AN20"
        End Sub

        ''' <summary>
        ''' Passes the Construtor to Conteudo.Recebe under the literal key "reportConstrutor"; a
        ''' second call sends another value under the same key.
        ''' </summary>
        Public Sub SetConstrutor(reportConstrutor As Global.Relatorios.Alunos.AN20.Construtor)
            Global.Relatorios.Conteudo.Recebe(Me, "reportConstrutor", reportConstrutor)
        End Sub
    End Class

End Namespace
