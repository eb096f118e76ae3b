' Layout InovarAlunos.Relatorios.Crystal.P028_Registo_Sumarios_Por_Disciplina: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P028_Registo_Sumarios_Por_Disciplina
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P028_Registo_Sumarios_Por_Disciplina"
        End Sub
    End Class

End Namespace
