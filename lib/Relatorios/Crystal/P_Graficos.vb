' Layout InovarAlunos.Relatorios.Crystal.P_Graficos: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P_Graficos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P_Graficos"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
