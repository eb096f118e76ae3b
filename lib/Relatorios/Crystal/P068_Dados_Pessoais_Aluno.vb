' Layout InovarAlunos.Relatorios.Crystal.P068_Dados_Pessoais_Aluno: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P068_Dados_Pessoais_Aluno
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P068_Dados_Pessoais_Aluno"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
