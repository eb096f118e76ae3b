' Layout InovarAlunos.Relatorios.Crystal.P09_RelacaoHorasFrequentadasAlunosSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P09_RelacaoHorasFrequentadasAlunosSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P09_RelacaoHorasFrequentadasAlunosSemTempo"
        End Sub
    End Class

End Namespace
