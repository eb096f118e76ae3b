' Layout InovarAlunos.Relatorios.Crystal.P097_FCT_AcompanhamentoPAF: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P097_FCT_AcompanhamentoPAF
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P097_FCT_AcompanhamentoPAF"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
