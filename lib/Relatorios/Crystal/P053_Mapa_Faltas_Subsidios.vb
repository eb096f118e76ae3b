' Layout InovarAlunos.Relatorios.Crystal.P053_Mapa_Faltas_Subsidios: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P053_Mapa_Faltas_Subsidios
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P053_Mapa_Faltas_Subsidios"
        End Sub
    End Class

End Namespace
