' Layout InovarAlunos.Relatorios.Crystal.P06_RelacaoHorasLeccionadasDocentesSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P06_RelacaoHorasLeccionadasDocentesSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P06_RelacaoHorasLeccionadasDocentesSemTempo"
        End Sub
    End Class

End Namespace
