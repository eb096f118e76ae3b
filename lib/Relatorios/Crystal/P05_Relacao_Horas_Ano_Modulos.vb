' Layout InovarAlunos.Relatorios.Crystal.P05_Relacao_Horas_Ano_Modulos: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P05_Relacao_Horas_Ano_Modulos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P05_Relacao_Horas_Ano_Modulos"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
