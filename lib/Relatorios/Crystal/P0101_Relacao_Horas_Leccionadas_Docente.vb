' Layout InovarAlunos.Relatorios.Crystal.P0101_Relacao_Horas_Leccionadas_Docente: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P0101_Relacao_Horas_Leccionadas_Docente
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P0101_Relacao_Horas_Leccionadas_Docente"
        End Sub
    End Class

End Namespace
