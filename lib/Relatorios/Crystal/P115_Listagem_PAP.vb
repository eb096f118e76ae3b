' Layout InovarAlunos.Relatorios.Crystal.P115_Listagem_PAP: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P115_Listagem_PAP
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P115_Listagem_PAP"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
