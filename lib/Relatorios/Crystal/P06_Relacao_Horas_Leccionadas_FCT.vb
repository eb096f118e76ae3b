' Layout InovarAlunos.Relatorios.Crystal.P06_Relacao_Horas_Leccionadas_FCT: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P06_Relacao_Horas_Leccionadas_FCT
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P06_Relacao_Horas_Leccionadas_FCT"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
