' Layout InovarAlunos.Relatorios.Crystal.SEC004_Requerimento: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class SEC004_Requerimento
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "SEC004_Requerimento"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
