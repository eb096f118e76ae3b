' Layout InovarAlunos.Relatorios.Crystal.P087_RelacaoDeSumariosEmFalta: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P087_RelacaoDeSumariosEmFalta
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P087_RelacaoDeSumariosEmFalta"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
