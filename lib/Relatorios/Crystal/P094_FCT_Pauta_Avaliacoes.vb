' Layout InovarAlunos.Relatorios.Crystal.P094_FCT_Pauta_Avaliacoes: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P094_FCT_Pauta_Avaliacoes
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P094_FCT_Pauta_Avaliacoes"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
