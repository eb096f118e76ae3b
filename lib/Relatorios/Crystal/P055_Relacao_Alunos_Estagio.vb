' Layout InovarAlunos.Relatorios.Crystal.P055_Relacao_Alunos_Estagio: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P055_Relacao_Alunos_Estagio
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P055_Relacao_Alunos_Estagio"
        End Sub
    End Class

End Namespace
