' Layout InovarAlunos.Relatorios.Crystal.P023a_Contrato_Formacao: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P023a_Contrato_Formacao
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P023a_Contrato_Formacao"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
