' Layout InovarAlunos.Relatorios.Crystal.P40_Mapa_Faltas_Disciplina_Modulo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P40_Mapa_Faltas_Disciplina_Modulo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P40_Mapa_Faltas_Disciplina_Modulo"
        End Sub
    End Class

End Namespace
