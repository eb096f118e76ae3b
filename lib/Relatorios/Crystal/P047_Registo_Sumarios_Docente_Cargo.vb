' Layout InovarAlunos.Relatorios.Crystal.P047_Registo_Sumarios_Docente_Cargo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P047_Registo_Sumarios_Docente_Cargo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P047_Registo_Sumarios_Docente_Cargo"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
