' Layout InovarAlunos.Relatorios.Crystal.P026_RelacaoHorasFrequentadasAlunosAnualSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P026_RelacaoHorasFrequentadasAlunosAnualSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P026_RelacaoHorasFrequentadasAlunosAnualSemTempo"
        End Sub
    End Class

End Namespace
