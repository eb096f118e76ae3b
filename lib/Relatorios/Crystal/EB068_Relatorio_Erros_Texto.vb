' Layout InovarAlunos.Relatorios.Crystal.EB068_Relatorio_Erros_Texto: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB068_Relatorio_Erros_Texto
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB068_Relatorio_Erros_Texto"
        End Sub
    End Class

End Namespace
