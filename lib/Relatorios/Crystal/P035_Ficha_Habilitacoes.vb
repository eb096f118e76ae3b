' Layout InovarAlunos.Relatorios.Crystal.P035_Ficha_Habilitacoes: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P035_Ficha_Habilitacoes
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P035_Ficha_Habilitacoes"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
