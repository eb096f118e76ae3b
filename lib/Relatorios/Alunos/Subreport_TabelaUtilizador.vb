' Layout Relatorios.Alunos.Subreport_TabelaUtilizador: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class Subreport_TabelaUtilizador
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_TabelaUtilizador"
            DocumentName = "Subreport_TabelaUtilizador"
        End Sub

        Public Sub New(landscape As Object, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "landscape", landscape)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
        End Sub

        Public Sub SetSource(d As Global.Relatorios.Alunos.Subreport_TabelaUtilizador.Dados)
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
        End Sub

        Public Class Dados

            Public Sub New()
            End Sub

            Public Sub New(nome As String, lC As System.Collections.Generic.List(Of String), idsLinhas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.Subreport_TabelaUtilizador.Linhas), primeiraLinhaCabecalho As Object)
            End Sub
        End Class

        Public Class Linhas

            Public Sub New()
            End Sub

            Public Sub New(dadosNestaLinha As System.Collections.Generic.List(Of String))
            End Sub
        End Class
    End Class

End Namespace
