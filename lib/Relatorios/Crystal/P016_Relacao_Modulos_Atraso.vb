' Layout InovarAlunos.Relatorios.Crystal.P016_Relacao_Modulos_Atraso: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P016_Relacao_Modulos_Atraso
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P016_Relacao_Modulos_Atraso"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
