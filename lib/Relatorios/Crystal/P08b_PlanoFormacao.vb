' Layout InovarAlunos.Relatorios.Crystal.P08b_PlanoFormacao: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P08b_PlanoFormacao
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P08b_PlanoFormacao"
        End Sub
    End Class

End Namespace
