' Layout InovarAlunos.Relatorios.Crystal.P055b_Relacao_Alunos_Estagio_InicioFim: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P055b_Relacao_Alunos_Estagio_InicioFim
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P055b_Relacao_Alunos_Estagio_InicioFim"
        End Sub
    End Class

End Namespace
