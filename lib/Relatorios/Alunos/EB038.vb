' Layout family Relatorios.Alunos.EB038: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB038

    Public Class Formula
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB038"
            DocumentName = "EB038"
        End Sub

        Public Sub New(nomeReduzidoRelatorio As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "nomeReduzidoRelatorio", nomeReduzidoRelatorio)
        End Sub

        Public Sub SetToReport(formula As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
