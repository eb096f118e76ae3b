' Layout InovarAlunos.Relatorios.Crystal.P075_Pauta_Avaliacao_Modulo_ComData: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P075_Pauta_Avaliacao_Modulo_ComData
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P075_Pauta_Avaliacao_Modulo_ComData"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
