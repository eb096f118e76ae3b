' Layout InovarAlunos.Relatorios.Crystal.P096_FCT_SumariosPorDocente: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P096_FCT_SumariosPorDocente
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P096_FCT_SumariosPorDocente"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
