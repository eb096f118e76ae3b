' Layout InovarAlunos.Relatorios.Crystal.P106_RelacaoDeDirectoresDeCurso: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P106_RelacaoDeDirectoresDeCurso
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P106_RelacaoDeDirectoresDeCurso"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
