' Layout InovarAlunos.Relatorios.Crystal.P077b_Horario_Turma: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P077b_Horario_Turma
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P077b_Horario_Turma"
        End Sub
    End Class

End Namespace
