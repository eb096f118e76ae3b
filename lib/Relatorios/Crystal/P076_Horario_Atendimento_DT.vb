' Layout InovarAlunos.Relatorios.Crystal.P076_Horario_Atendimento_DT: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P076_Horario_Atendimento_DT
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P076_Horario_Atendimento_DT"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
