' Layout Relatorios.Alunos.ListaDeRedutores: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class ListaDeRedutores
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "ListaDeRedutores"
            DocumentName = "ListaDeRedutores"
        End Sub

        ''' <summary>
        ''' Passes the rows under the key "listaDeCandidatos" and the year under "ano"; the keys are
        ''' fixed literals, so the parameter names can change without altering them.
        ''' </summary>
        Public Sub AddFormula(listaDeCandidatos As System.Collections.Generic.List(Of Global.Relatorios.Alunos.ListaDeRedutores.Formula), ano As String)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "listaDeCandidatos", listaDeCandidatos)
            Global.Relatorios.Conteudo.Recebe(Me, "ano", ano)
        End Sub

        Public Class Formula

            ''' <summary>
            ''' Ano is Object here while Escola is String, the reverse of the Formula in
            ''' ListaDeCandidatos.
            ''' </summary>
            Public Property Ano As Object
            Public Property Escola As String
            Public Property NomeAluno As Object
            Public Property NomeEncarregado As Object
            Public Property NrDeIdentificao As Object
            Public Property Ordem As String
        End Class
    End Class

End Namespace
