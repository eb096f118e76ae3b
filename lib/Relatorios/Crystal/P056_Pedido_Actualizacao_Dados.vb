' Layout InovarAlunos.Relatorios.Crystal.P056_Pedido_Actualizacao_Dados: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P056_Pedido_Actualizacao_Dados
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P056_Pedido_Actualizacao_Dados"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
