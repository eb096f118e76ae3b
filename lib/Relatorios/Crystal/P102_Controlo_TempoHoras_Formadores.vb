' Layout InovarAlunos.Relatorios.Crystal.P102_Controlo_TempoHoras_Formadores: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P102_Controlo_TempoHoras_Formadores
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P102_Controlo_TempoHoras_Formadores"
        End Sub
    End Class

End Namespace
