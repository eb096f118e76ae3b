' Layout InovarAlunos.Relatorios.Crystal.P37_Mapa_Faltas_Anual: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P37_Mapa_Faltas_Anual
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P37_Mapa_Faltas_Anual"
        End Sub
    End Class

End Namespace
