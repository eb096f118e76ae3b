' Layout InovarAlunos.Relatorios.Crystal.EB136_RelatorioFinalPeriodoPrimeiroCiclo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB136_RelatorioFinalPeriodoPrimeiroCiclo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB136_RelatorioFinalPeriodoPrimeiroCiclo"
        End Sub
    End Class

End Namespace
