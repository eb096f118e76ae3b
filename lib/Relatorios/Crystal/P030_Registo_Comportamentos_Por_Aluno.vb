' Layout InovarAlunos.Relatorios.Crystal.P030_Registo_Comportamentos_Por_Aluno: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P030_Registo_Comportamentos_Por_Aluno
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P030_Registo_Comportamentos_Por_Aluno"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
