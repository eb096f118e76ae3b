' Layout InovarAlunos.Relatorios.Crystal.P058_Protocolo_Empresas: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P058_Protocolo_Empresas
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P058_Protocolo_Empresas"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
