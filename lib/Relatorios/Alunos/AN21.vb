' Layout Relatorios.Alunos.AN21: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report whose only data is the Construtor passed to the second constructor; no other member
    ''' sends data, so an instance built with the parameterless constructor sends none.
    ''' </summary>
    Public Class AN21
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN21"
            DocumentName = "AN21"
        End Sub

        ''' <summary>
        ''' Runs Me.New() first to set Name and DocumentName, then passes the record to
        ''' Conteudo.Recebe under the key "relatorio".
        ''' </summary>
        Public Sub New(relatorio As Global.Relatorios.Alunos.AN21.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "relatorio", relatorio)
        End Sub

        ''' <summary>
        ''' Every member but EnsinoBasico (Boolean) and NumProcesso (Integer) is String,
        ''' DataNascimento included, so dates are carried as text the caller has already formatted.
        ''' </summary>
        Public Class Construtor

            Public Property AndarAluno As String
            Public Property AnoLetivo As String
            Public Property CodigoPostalAluno As String
            Public Property ConcelhoAluno As String
            Public Property DataNascimento As String
            Public Property EnsinoBasico As Boolean
            Public Property EstabelecimentoEnsino As String
            Public Property IDRelatorio As String
            Public Property LocalidadeAluno As String
            Public Property MoradaAluno As String
            Public Property Naturalidade As String
            Public Property NivelEnsino As String
            Public Property NomeAluno As String
            Public Property NomeMae As String
            Public Property NomePai As String
            Public Property NumBI_Cedula As String
            Public Property NumLote As String
            Public Property NumProcesso As Integer
            Public Property ProvinciaMoradaAluno As String
            Public Property ProvinciaNatuaralidadeAluno As String
        End Class
    End Class

End Namespace
