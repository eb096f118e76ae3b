' Layout InovarAlunos.Relatorios.Crystal.P066A_Registo_Presencas_Turno_SemNumMatric: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P066A_Registo_Presencas_Turno_SemNumMatric
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P066A_Registo_Presencas_Turno_SemNumMatric"
        End Sub
    End Class

End Namespace
