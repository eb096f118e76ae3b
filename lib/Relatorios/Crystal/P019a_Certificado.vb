' Layout InovarAlunos.Relatorios.Crystal.P019a_Certificado: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P019a_Certificado
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P019a_Certificado"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
