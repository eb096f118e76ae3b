' Layout family Relatorios.Alunos.EB124: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB124

    Public Class Formula
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB124"
            DocumentName = "EB124"
        End Sub

        Public Sub SetToReport(l As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "l", l)
        End Sub
    End Class

End Namespace
