' Layout InovarAlunos.Relatorios.Crystal.P08_PlanoFormacao: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P08_PlanoFormacao
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P08_PlanoFormacao"
        End Sub
    End Class

End Namespace
