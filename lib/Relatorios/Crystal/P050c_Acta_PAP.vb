' Layout InovarAlunos.Relatorios.Crystal.P050c_Acta_PAP: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P050c_Acta_PAP
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P050c_Acta_PAP"
        End Sub
    End Class

End Namespace
