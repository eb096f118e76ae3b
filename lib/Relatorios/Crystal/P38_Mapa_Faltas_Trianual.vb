' Layout InovarAlunos.Relatorios.Crystal.P38_Mapa_Faltas_Trianual: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P38_Mapa_Faltas_Trianual
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P38_Mapa_Faltas_Trianual"
        End Sub
    End Class

End Namespace
