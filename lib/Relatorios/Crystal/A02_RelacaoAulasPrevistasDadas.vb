' Layout InovarAlunos.Relatorios.Crystal.A02_RelacaoAulasPrevistasDadas: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class A02_RelacaoAulasPrevistasDadas
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "A02_RelacaoAulasPrevistasDadas"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
