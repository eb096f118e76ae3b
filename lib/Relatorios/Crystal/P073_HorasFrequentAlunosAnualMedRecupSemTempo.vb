' Layout InovarAlunos.Relatorios.Crystal.P073_HorasFrequentAlunosAnualMedRecupSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P073_HorasFrequentAlunosAnualMedRecupSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P073_HorasFrequentAlunosAnualMedRecupSemTempo"
        End Sub
    End Class

End Namespace
