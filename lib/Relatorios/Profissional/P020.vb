' Layout Relatorios.Profissional.P020: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Sets up the Telerik report "P020". Both constructors name the report and its document
    ''' "P020". When values are given, the second constructor passes a Construtor and a Configuracao
    ''' to Conteudo.Recebe under the keys "construtor_p020" and "config". Construtor holds the
    ''' header values and Configuracao a single Boolean.
    ''' </summary>
    Public Class P020
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P020"
            DocumentName = "P020"
        End Sub

        Public Sub New(construtor_p020 As Global.Relatorios.Profissional.P020.Construtor, config As Global.Relatorios.Profissional.P020.Configuracao)
            ' In VB, Me.New must be the first statement, so Name and DocumentName are set before
            ' either value is handed over.
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor_p020", construtor_p020)
            Global.Relatorios.Conteudo.Recebe(Me, "config", config)
        End Sub

        Public Class Configuracao

            Public Property MostraLicenciamento As Boolean
        End Class

        Public Class Construtor

            Public Property CargosServicosAdministrativos As String
            Public Property ChefeSAE As String
            Public Property CodigoEscola As String
            Public Property ConcelhoEscola As String
            Public Property ContatosEscola As String
            Public Property DataCertidao As Object
            ''' <summary>
            ''' Date is a value type, so an unset DataNascimento is 1 January 0001 rather than
            ''' Nothing, unlike DataCertidao, which is Object.
            ''' </summary>
            Public Property DataNascimento As Date
            Public Property Empresa As String
            Public Property EscolaLicenciada As String
            Public Property EstadoMatricula As String
            Public Property EstadoMatriculaAnterior As String
            Public Property NomeAluno As String
            Public Property NomeEscola As String
            Public Property NomeMae As String
            Public Property NomeMod As String
            Public Property NomePai As String
            Public Property NumBI As String
            Public Property NumerosIdentificativos As String
            Public Property NumProcesso As Integer
            Public Property TipoID As String
        End Class
    End Class

End Namespace
