' Layout InovarAlunos.Relatorios.Crystal.P40_MapaFaltasDisciplinaModuloSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P40_MapaFaltasDisciplinaModuloSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P40_MapaFaltasDisciplinaModuloSemTempo"
        End Sub
    End Class

End Namespace
