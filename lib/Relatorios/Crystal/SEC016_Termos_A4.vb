' Layout InovarAlunos.Relatorios.Crystal.SEC016_Termos_A4: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class SEC016_Termos_A4
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "SEC016_Termos_A4"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
