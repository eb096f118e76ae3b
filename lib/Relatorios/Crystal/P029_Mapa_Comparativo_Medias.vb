' Layout InovarAlunos.Relatorios.Crystal.P029_Mapa_Comparativo_Medias: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P029_Mapa_Comparativo_Medias
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P029_Mapa_Comparativo_Medias"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
