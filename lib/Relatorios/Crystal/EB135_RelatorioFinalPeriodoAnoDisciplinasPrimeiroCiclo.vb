' Layout InovarAlunos.Relatorios.Crystal.EB135_RelatorioFinalPeriodoAnoDisciplinasPrimeiroCiclo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB135_RelatorioFinalPeriodoAnoDisciplinasPrimeiroCiclo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB135_RelatorioFinalPeriodoAnoDisciplinasPrimeiroCiclo"
        End Sub
    End Class

End Namespace
