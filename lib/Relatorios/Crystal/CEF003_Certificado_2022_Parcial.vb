' Layout InovarAlunos.Relatorios.Crystal.CEF003_Certificado_2022_Parcial: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class CEF003_Certificado_2022_Parcial
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "CEF003_Certificado_2022_Parcial"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
