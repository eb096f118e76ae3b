' Layout family Relatorios.Alunos.EB121: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB121

    Public Class Formula
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB121"
            DocumentName = "EB121"
        End Sub

        Public Sub SetToReport(lst As Object, nomeAluno As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "lst", lst)
            Global.Relatorios.Conteudo.Recebe(Me, "nomeAluno", nomeAluno)
        End Sub
    End Class

End Namespace
