' Layout Relatorios.Alunos.ListaDeCandidatos: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class ListaDeCandidatos
        Inherits Telerik.Reporting.Report

        ''' <summary>
        ''' Name and DocumentName are both set to the class name, so every instance built this way
        ''' carries the same identifiers.
        ''' </summary>
        Public Sub New()
            Name = "ListaDeCandidatos"
            DocumentName = "ListaDeCandidatos"
        End Sub

        ''' <summary>
        ''' Hands the list over under the key "listaDeCandidatos" and the flag under "tardio"; these
        ''' literal keys, not the parameter names, are what the two Conteudo calls receive, so
        ''' changing a literal changes what is passed.
        ''' </summary>
        Public Sub AddFormula(listaDeCandidatos As System.Collections.Generic.List(Of Global.Relatorios.Alunos.ListaDeCandidatos.Formula), tardio As Boolean)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "listaDeCandidatos", listaDeCandidatos)
            Global.Relatorios.Conteudo.Recebe(Me, "tardio", tardio)
        End Sub

        Public Class Formula

            Public Property Ano As String
            Public Property Escola As Object
            Public Property NomeAluno As Object
            Public Property NomeEncarregado As Object
            Public Property NrDeIdentificao As Object
            Public Property Ordem As String
            Public Property Tardia As String
        End Class
    End Class

End Namespace
