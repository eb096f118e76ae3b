' Layout InovarAlunos.Relatorios.Crystal.P077c_Horario_Docente: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P077c_Horario_Docente
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P077c_Horario_Docente"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
