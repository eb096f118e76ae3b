' Layout InovarAlunos.Relatorios.Crystal.P073_Relacao_Horas_Frequentadas_Alunos_Anual_MedidasRecuperacao: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P073_Relacao_Horas_Frequentadas_Alunos_Anual_MedidasRecuperacao
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P073_Relacao_Horas_Frequentadas_Alunos_Anual_MedidasRecuperacao"
        End Sub
    End Class

End Namespace
