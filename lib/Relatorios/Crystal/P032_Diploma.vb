' Layout InovarAlunos.Relatorios.Crystal.P032_Diploma: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P032_Diploma
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P032_Diploma"
        End Sub
    End Class

End Namespace
