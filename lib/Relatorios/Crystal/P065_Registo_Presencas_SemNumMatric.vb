' Layout InovarAlunos.Relatorios.Crystal.P065_Registo_Presencas_SemNumMatric: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P065_Registo_Presencas_SemNumMatric
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P065_Registo_Presencas_SemNumMatric"
        End Sub
    End Class

End Namespace
