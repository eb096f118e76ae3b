' Layout InovarAlunos.Relatorios.Crystal.P071b_MapaFaltasMedidasCorrectivasSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P071b_MapaFaltasMedidasCorrectivasSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P071b_MapaFaltasMedidasCorrectivasSemTempo"
        End Sub
    End Class

End Namespace
