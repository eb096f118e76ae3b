' Layout InovarAlunos.Relatorios.Crystal.P039_RelacaoTurma: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P039_RelacaoTurma
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P039_RelacaoTurma"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
