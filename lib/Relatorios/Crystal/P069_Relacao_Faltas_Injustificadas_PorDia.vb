' Layout InovarAlunos.Relatorios.Crystal.P069_Relacao_Faltas_Injustificadas_PorDia: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P069_Relacao_Faltas_Injustificadas_PorDia
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P069_Relacao_Faltas_Injustificadas_PorDia"
        End Sub
    End Class

End Namespace
