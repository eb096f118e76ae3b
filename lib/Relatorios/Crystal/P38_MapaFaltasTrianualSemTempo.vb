' Layout InovarAlunos.Relatorios.Crystal.P38_MapaFaltasTrianualSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P38_MapaFaltasTrianualSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P38_MapaFaltasTrianualSemTempo"
        End Sub
    End Class

End Namespace
