' Layout InovarAlunos.Relatorios.Crystal.P06_Relacao_Horas_Leccionadas_Docentes: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P06_Relacao_Horas_Leccionadas_Docentes
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P06_Relacao_Horas_Leccionadas_Docentes"
        End Sub
    End Class

End Namespace
