' Layout InovarAlunos.Relatorios.Crystal.P077_Horario_Turma: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P077_Horario_Turma
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P077_Horario_Turma"
        End Sub
    End Class

End Namespace
