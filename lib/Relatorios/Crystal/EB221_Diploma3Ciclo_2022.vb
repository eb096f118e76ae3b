' Layout InovarAlunos.Relatorios.Crystal.EB221_Diploma3Ciclo_2022: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB221_Diploma3Ciclo_2022
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB221_Diploma3Ciclo_2022"
        End Sub
    End Class

End Namespace
