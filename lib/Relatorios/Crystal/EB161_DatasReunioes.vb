' Layout InovarAlunos.Relatorios.Crystal.EB161_DatasReunioes: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB161_DatasReunioes
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB161_DatasReunioes"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
