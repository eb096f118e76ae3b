' Layout InovarAlunos.Relatorios.Crystal.P08a_PlanoFormacao: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P08a_PlanoFormacao
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P08a_PlanoFormacao"
        End Sub
    End Class

End Namespace
