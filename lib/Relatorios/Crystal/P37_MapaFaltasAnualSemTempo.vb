' Layout InovarAlunos.Relatorios.Crystal.P37_MapaFaltasAnualSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P37_MapaFaltasAnualSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P37_MapaFaltasAnualSemTempo"
        End Sub
    End Class

End Namespace
