' Layout Relatorios.Alunos.AN24: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report that receives Formula records only through AddSource; the parameterless constructor
    ''' sets the names and sends nothing.
    ''' </summary>
    Public Class AN24
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "AN24"
            DocumentName = "AN24"
        End Sub

        ''' <summary>
        ''' Each call passes one Formula to Conteudo.AcrescentaDados under the same literal key
        ''' "novoFormula", the key AN18's AddSource also uses.
        ''' </summary>
        Public Sub AddSource(novoFormula As Global.Relatorios.Alunos.AN24.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "novoFormula", novoFormula)
        End Sub

        ''' <summary>
        ''' NumProcesso is the only value type here and reads 0 when unset. Data, DataNascimento,
        ''' Estrangeiro, Local, Naturalidade and TipoDocID are Object and the rest are String, so
        ''' every other member starts as Nothing.
        ''' </summary>
        Public Class Formula

            Public Property Ano As String
            Public Property CicloEnsino As String
            Public Property Data As Object
            Public Property DataNascimento As Object
            Public Property Estrangeiro As Object
            Public Property frequenta As String
            Public Property IDRelatorio As String
            Public Property Local As Object
            Public Property Morada As String
            Public Property Naturalidade As Object
            Public Property NomeAluno As String
            Public Property NomeChefeSA As String
            Public Property NomeEscola As String
            Public Property NomeMae As String
            Public Property NomePai As String
            Public Property NumAluno As String
            Public Property NumDocID As String
            Public Property NumProcesso As Integer
            Public Property ServicoAdmin As String
            Public Property Situacao As String
            Public Property TipoDocID As Object
            Public Property Turma As String
        End Class
    End Class

End Namespace
