' Layout InovarAlunos.Relatorios.Crystal.P10_Dados_Encarregado_Educ: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P10_Dados_Encarregado_Educ
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P10_Dados_Encarregado_Educ"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
