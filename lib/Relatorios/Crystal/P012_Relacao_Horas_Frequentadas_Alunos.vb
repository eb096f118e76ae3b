' Layout InovarAlunos.Relatorios.Crystal.P012_Relacao_Horas_Frequentadas_Alunos: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P012_Relacao_Horas_Frequentadas_Alunos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P012_Relacao_Horas_Frequentadas_Alunos"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
