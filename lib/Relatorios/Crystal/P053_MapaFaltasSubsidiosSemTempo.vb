' Layout InovarAlunos.Relatorios.Crystal.P053_MapaFaltasSubsidiosSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P053_MapaFaltasSubsidiosSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P053_MapaFaltasSubsidiosSemTempo"
        End Sub
    End Class

End Namespace
