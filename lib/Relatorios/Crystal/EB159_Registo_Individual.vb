' Layout InovarAlunos.Relatorios.Crystal.EB159_Registo_Individual: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB159_Registo_Individual
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB159_Registo_Individual"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
