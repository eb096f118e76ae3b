' Layout InovarAlunos.Relatorios.Crystal.P024_RegistoSumariosPorDocenteSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P024_RegistoSumariosPorDocenteSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P024_RegistoSumariosPorDocenteSemTempo"
        End Sub
    End Class

End Namespace
