' Layout Relatorios.Alunos.EB170: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB170
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB170"
            DocumentName = "EB170"
        End Sub

        ''' <summary>
        ''' After the names are set, passes the Construtor as "construtor" and the Configuracao as
        ''' "valor2" to Conteudo.Recebe, in that order.
        ''' </summary>
        Public Sub New(construtor As Global.Relatorios.Alunos.EB170.Construtor, valor2 As Global.Relatorios.Alunos.EB170.Configuracao)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        Public Sub AddSource(source As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "source", source)
        End Sub

        ''' <summary>
        ''' Uses the key "valor1", distinct from the "source" key of AddSource, so the two calls
        ''' feed the report under separate keys.
        ''' </summary>
        Public Sub AddSourceToModulosPraticos(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Both flags start as False, so a Configuracao created without setting them passes both as
        ''' False.
        ''' </summary>
        Public Class Configuracao

            Public Property MostraCabecalho As Boolean
            Public Property MostraRodape As Boolean
        End Class

        ''' <summary>
        ''' Concluiu is a Boolean that starts as False. DataNascimento, NumProcAluno and the other
        ''' text fields are strings, while BI, Freguesia, NomeCurso and ConcelhoNaturalidade are
        ''' Object.
        ''' </summary>
        Public Class Construtor

            Public Property BI As Object
            Public Property CargoServicosAdministrativos As String
            Public Property ChefeSAE As String
            Public Property ConcelhoEscola As String
            Public Property ConcelhoNaturalidade As Object
            Public Property Concluiu As Boolean
            Public Property DataNascimento As String
            Public Property Freguesia As Object
            Public Property Frequencia As String
            Public Property IDRelatorio As String
            Public Property Nivel As String
            Public Property NomeAluno As String
            Public Property NomeCurso As Object
            Public Property NomeMae As String
            Public Property NomePai As String
            Public Property NumProcAluno As String
            Public Property PAF As String
        End Class

        Public Class Formula
        End Class
    End Class

End Namespace
