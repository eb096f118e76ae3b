' Layout InovarAlunos.Relatorios.Crystal.EB135_RelatorioFinalPeriodoAnoDisciplinas: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB135_RelatorioFinalPeriodoAnoDisciplinas
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB135_RelatorioFinalPeriodoAnoDisciplinas"
        End Sub
    End Class

End Namespace
