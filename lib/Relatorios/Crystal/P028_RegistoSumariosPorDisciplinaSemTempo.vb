' Layout InovarAlunos.Relatorios.Crystal.P028_RegistoSumariosPorDisciplinaSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P028_RegistoSumariosPorDisciplinaSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P028_RegistoSumariosPorDisciplinaSemTempo"
        End Sub
    End Class

End Namespace
