' Layout InovarAlunos.Relatorios.Crystal.P111_Pauta_Final_Disciplina: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P111_Pauta_Final_Disciplina
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P111_Pauta_Final_Disciplina"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
