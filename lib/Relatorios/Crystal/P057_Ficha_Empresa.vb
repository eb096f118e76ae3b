' Layout InovarAlunos.Relatorios.Crystal.P057_Ficha_Empresa: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P057_Ficha_Empresa
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P057_Ficha_Empresa"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
