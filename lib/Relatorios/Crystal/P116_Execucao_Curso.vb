' Layout InovarAlunos.Relatorios.Crystal.P116_Execucao_Curso: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P116_Execucao_Curso
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P116_Execucao_Curso"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
