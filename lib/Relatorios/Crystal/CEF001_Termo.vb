' Layout InovarAlunos.Relatorios.Crystal.CEF001_Termo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class CEF001_Termo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "CEF001_Termo"
        End Sub
    End Class

End Namespace
