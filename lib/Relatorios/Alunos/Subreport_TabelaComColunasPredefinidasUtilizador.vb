' Layout Relatorios.Alunos.Subreport_TabelaComColunasPredefinidasUtilizador: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Names the report in the parameterless constructor, then hands an orientation value, a header
    ''' object and a table description to Conteudo.Recebe. Dados and Linhas only hold values. Dados
    ''' is neither a plain value nor a collection, so Recebe lays it out field by field instead of
    ''' binding it as rows.
    ''' </summary>
    Public Class Subreport_TabelaComColunasPredefinidasUtilizador
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_TabelaComColunasPredefinidasUtilizador"
            DocumentName = "Subreport_TabelaComColunasPredefinidasUtilizador"
        End Sub

        ''' <summary>
        ''' landscape becomes the "landscape" report parameter only when its runtime type is a
        ''' primitive, enum, String, Decimal or Date. A Nothing value is skipped.
        ''' </summary>
        Public Sub New(landscape As Object, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "landscape", landscape)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
        End Sub

        ''' <summary>
        ''' Recebe passes Dados to MostraCampos. Nome becomes the text box "d.Nome" reading "Nome:
        ''' …", and the IdsLinhas list becomes a table item "d.IdsLinhas". DadosTabela becomes a
        ''' text box or a table depending on its runtime type. Properties that are Nothing add no
        ''' item.
        ''' </summary>
        Public Sub SetSource(d As Global.Relatorios.Alunos.Subreport_TabelaComColunasPredefinidasUtilizador.Dados)
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
        End Sub

        Public Class Dados

            Public Property DadosTabela As Object
            Public Property IdsLinhas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.Subreport_TabelaComColunasPredefinidasUtilizador.Linhas)
            Public Property Nome As String

            Public Sub New()
            End Sub

            Public Sub New(nome As String, dadosTabela As Object, idsLinhas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.Subreport_TabelaComColunasPredefinidasUtilizador.Linhas))
                Me.Nome = nome
                Me.DadosTabela = dadosTabela
                Me.IdsLinhas = idsLinhas
            End Sub
        End Class

        Public Class Linhas

            Public Property Linhas As Object
            Public Property NomeAluno As Object
            Public Property NumOrdem As Object

            Public Sub New()
            End Sub

            Public Sub New(numOrdem As Object, nomeAluno As Object, linhas As Object)
                Me.NumOrdem = numOrdem
                Me.NomeAluno = nomeAluno
                Me.Linhas = linhas
            End Sub
        End Class
    End Class

End Namespace
