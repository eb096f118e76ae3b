' Layout InovarAlunos.Relatorios.Crystal.P048_Relacao_Faltas_Por_Aluno: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P048_Relacao_Faltas_Por_Aluno
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P048_Relacao_Faltas_Por_Aluno"
        End Sub
    End Class

End Namespace
