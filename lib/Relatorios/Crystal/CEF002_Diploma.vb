' Layout InovarAlunos.Relatorios.Crystal.CEF002_Diploma: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class CEF002_Diploma
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "CEF002_Diploma"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
        End Sub
    End Class

End Namespace
