' Layout InovarAlunos.Relatorios.Crystal.P026_Relacao_Horas_Frequentadas_Alunos_Anual: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P026_Relacao_Horas_Frequentadas_Alunos_Anual
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P026_Relacao_Horas_Frequentadas_Alunos_Anual"
        End Sub
    End Class

End Namespace
