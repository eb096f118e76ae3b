' Layout InovarAlunos.Relatorios.Crystal.P077a_Horario_Turma_Sab: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P077a_Horario_Turma_Sab
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P077a_Horario_Turma_Sab"
        End Sub
    End Class

End Namespace
