' Layout InovarAlunos.Relatorios.Crystal.CEF002_Diploma_2022: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class CEF002_Diploma_2022
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "CEF002_Diploma_2022"
        End Sub
    End Class

End Namespace
