' Layout family Relatorios.Alunos.EB130: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB130

    Public Class Formula
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB130"
            DocumentName = "EB130"
        End Sub

        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB130.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
