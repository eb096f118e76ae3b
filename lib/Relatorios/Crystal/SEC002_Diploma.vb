' Layout InovarAlunos.Relatorios.Crystal.SEC002_Diploma: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class SEC002_Diploma
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "SEC002_Diploma"
        End Sub
    End Class

End Namespace
