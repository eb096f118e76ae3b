' Layout InovarAlunos.Relatorios.Crystal.EB136_RelatorioFinalPeriodo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB136_RelatorioFinalPeriodo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB136_RelatorioFinalPeriodo"
        End Sub
    End Class

End Namespace
