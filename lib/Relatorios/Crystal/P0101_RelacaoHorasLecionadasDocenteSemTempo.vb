' Layout InovarAlunos.Relatorios.Crystal.P0101_RelacaoHorasLecionadasDocenteSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P0101_RelacaoHorasLecionadasDocenteSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P0101_RelacaoHorasLecionadasDocenteSemTempo"
        End Sub
    End Class

End Namespace
