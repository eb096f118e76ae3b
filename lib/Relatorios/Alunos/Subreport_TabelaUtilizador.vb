' Layout Relatorios.Alunos.Subreport_TabelaUtilizador: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Names the report, then stores an orientation value, a header object and a Dados table
    ''' description through Conteudo.Recebe. Dados is not a collection, so Recebe spreads its
    ''' properties over text boxes and table items. Linhas carries the cells of one row as strings.
    ''' </summary>
    Public Class Subreport_TabelaUtilizador
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_TabelaUtilizador"
            DocumentName = "Subreport_TabelaUtilizador"
        End Sub

        ''' <summary>
        ''' landscape sets the "landscape" parameter only when its runtime type counts as a plain
        ''' value. Nothing leaves the report untouched.
        ''' </summary>
        Public Sub New(landscape As Object, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "landscape", landscape)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
        End Sub

        ''' <summary>
        ''' Both LC and IdsLinhas are lists, so MostraCampos turns each into a table item, "d.LC"
        ''' and "d.IdsLinhas". Nome gives the text box "d.Nome". For example, PrimeiraLinhaCabecalho
        ''' = True yields the text box "d.PrimeiraLinhaCabecalho" reading "PrimeiraLinhaCabecalho:
        ''' True".
        ''' </summary>
        Public Sub SetSource(d As Global.Relatorios.Alunos.Subreport_TabelaUtilizador.Dados)
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
        End Sub

        Public Class Dados

            Public Property IdsLinhas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.Subreport_TabelaUtilizador.Linhas)
            Public Property LC As System.Collections.Generic.List(Of String)
            Public Property Nome As String
            Public Property PrimeiraLinhaCabecalho As Object

            Public Sub New()
            End Sub

            Public Sub New(nome As String, lC As System.Collections.Generic.List(Of String), idsLinhas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.Subreport_TabelaUtilizador.Linhas), primeiraLinhaCabecalho As Object)
                Me.Nome = nome
                Me.LC = lC
                Me.IdsLinhas = idsLinhas
                Me.PrimeiraLinhaCabecalho = primeiraLinhaCabecalho
            End Sub
        End Class

        ''' <summary>
        ''' Each Linhas is one entry of the IdsLinhas list, and DadosNestaLinha holds that entry's
        ''' cell texts.
        ''' </summary>
        Public Class Linhas

            Public Property DadosNestaLinha As System.Collections.Generic.List(Of String)

            Public Sub New()
            End Sub

            Public Sub New(dadosNestaLinha As System.Collections.Generic.List(Of String))
                Me.DadosNestaLinha = dadosNestaLinha
            End Sub
        End Class
    End Class

End Namespace
