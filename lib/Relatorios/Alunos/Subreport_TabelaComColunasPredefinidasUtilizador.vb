' Layout Relatorios.Alunos.Subreport_TabelaComColunasPredefinidasUtilizador: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class Subreport_TabelaComColunasPredefinidasUtilizador
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_TabelaComColunasPredefinidasUtilizador"
            DocumentName = "Subreport_TabelaComColunasPredefinidasUtilizador"
        End Sub

        Public Sub New(landscape As Object, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "landscape", landscape)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
        End Sub

        Public Sub SetSource(d As Global.Relatorios.Alunos.Subreport_TabelaComColunasPredefinidasUtilizador.Dados)
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
        End Sub

        Public Class Dados

            Public Sub New()
            End Sub

            Public Sub New(nome As String, firstOrDefault As Object, idsLinhas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.Subreport_TabelaComColunasPredefinidasUtilizador.Linhas))
            End Sub
        End Class

        Public Class Linhas

            Public Sub New()
            End Sub

            Public Sub New(numOrdem As Object, nomeAluno As Object, linhas As Object)
            End Sub
        End Class
    End Class

End Namespace
