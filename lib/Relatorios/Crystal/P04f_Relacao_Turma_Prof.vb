' Layout InovarAlunos.Relatorios.Crystal.P04f_Relacao_Turma_Prof: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P04f_Relacao_Turma_Prof
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P04f_Relacao_Turma_Prof"
        End Sub
    End Class

End Namespace
