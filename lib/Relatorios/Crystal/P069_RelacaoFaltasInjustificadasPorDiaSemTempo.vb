' Layout InovarAlunos.Relatorios.Crystal.P069_RelacaoFaltasInjustificadasPorDiaSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P069_RelacaoFaltasInjustificadasPorDiaSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P069_RelacaoFaltasInjustificadasPorDiaSemTempo"
        End Sub
    End Class

End Namespace
