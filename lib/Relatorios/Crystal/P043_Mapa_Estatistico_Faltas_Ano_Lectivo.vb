' Layout InovarAlunos.Relatorios.Crystal.P043_Mapa_Estatistico_Faltas_Ano_Lectivo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P043_Mapa_Estatistico_Faltas_Ano_Lectivo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P043_Mapa_Estatistico_Faltas_Ano_Lectivo"
        End Sub
    End Class

End Namespace
