' Layout InovarAlunos.Relatorios.Crystal.P09_Relacao_Horas_Frequentadas_Alunos_: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P09_Relacao_Horas_Frequentadas_Alunos_
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P09_Relacao_Horas_Frequentadas_Alunos_"
        End Sub
    End Class

End Namespace
