' Layout InovarAlunos.Relatorios.Crystal.EB147_RequerimentoCertificadoHabilitacoes: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB147_RequerimentoCertificadoHabilitacoes
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB147_RequerimentoCertificadoHabilitacoes"
        End Sub
    End Class

End Namespace
