' Layout InovarAlunos.Relatorios.Crystal.P07_Relacao_Professores_Turma: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P07_Relacao_Professores_Turma
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P07_Relacao_Professores_Turma"
            ' The list without the teachers' contacts (P07a shows them).
            Campos = {"Nome", "Disciplina", "Horas"}
        End Sub
    End Class

End Namespace
