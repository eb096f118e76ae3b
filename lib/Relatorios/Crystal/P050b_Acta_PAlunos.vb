' Layout InovarAlunos.Relatorios.Crystal.P050b_Acta_PAlunos: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P050b_Acta_PAlunos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P050b_Acta_PAlunos"
        End Sub
    End Class

End Namespace
