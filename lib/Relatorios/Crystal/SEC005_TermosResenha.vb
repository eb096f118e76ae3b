' Layout InovarAlunos.Relatorios.Crystal.SEC005_TermosResenha: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class SEC005_TermosResenha
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "SEC005_TermosResenha"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
