' Layout InovarAlunos.Relatorios.Crystal.P01_List_Alunos_Prof: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P01_List_Alunos_Prof
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P01_List_Alunos_Prof"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
