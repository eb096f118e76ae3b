' Layout InovarAlunos.Relatorios.Crystal.CEF004_CertidaoCEF2Anos: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class CEF004_CertidaoCEF2Anos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "CEF004_CertidaoCEF2Anos"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
