' Layout InovarAlunos.Relatorios.Crystal.P03b_Pauta_Recuperacao_Modulo_ComTurma_LivroFolha: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P03b_Pauta_Recuperacao_Modulo_ComTurma_LivroFolha
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P03b_Pauta_Recuperacao_Modulo_ComTurma_LivroFolha"
        End Sub
    End Class

End Namespace
