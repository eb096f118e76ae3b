' Layout InovarAlunos.Relatorios.Crystal.P043_MapaEstatisticoFaltasAnoLectivoSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P043_MapaEstatisticoFaltasAnoLectivoSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P043_MapaEstatisticoFaltasAnoLectivoSemTempo"
        End Sub
    End Class

End Namespace
