' Layout InovarAlunos.Relatorios.Crystal.P048_RelacaoFaltasPorAlunoSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P048_RelacaoFaltasPorAlunoSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P048_RelacaoFaltasPorAlunoSemTempo"
        End Sub
    End Class

End Namespace
