' Layout family Relatorios.Alunos.EB101: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB101

    ''' <summary>
    ''' Holds a single set of fields for the report; Classificacoes and the three per-year members
    ''' are Object, so the compiler accepts any value there and type-checks only the String and
    ''' Boolean members.
    ''' </summary>
    Public Class Formula

        Public Property AnoLetivo As String
        Public Property Classificacoes As Object
        Public Property Concelho As String
        Public Property DataNascimento As String
        Public Property Freguesia As String
        Public Property Mensao As String
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property notNonoAno As Object
        Public Property notQuartoAno As Object
        Public Property notSextoAno As Object
        Public Property NumProcesso As String
        Public Property Observacoes As String
        Public Property SuprimirObservacoes As Boolean

        Public Class classificacao
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB101"
            DocumentName = "EB101"
        End Sub

        ''' <summary>
        ''' Chains to New() before passing valor1 to Recebe under the literal key "valor1"; the key
        ''' does not change if the parameter is renamed.
        ''' </summary>
        Public Sub New(valor1 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport(f1 As Global.Relatorios.Alunos.EB101.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f1", f1)
        End Sub
    End Class

End Namespace
