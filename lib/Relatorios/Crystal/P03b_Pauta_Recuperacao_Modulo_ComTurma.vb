' Layout InovarAlunos.Relatorios.Crystal.P03b_Pauta_Recuperacao_Modulo_ComTurma: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P03b_Pauta_Recuperacao_Modulo_ComTurma
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P03b_Pauta_Recuperacao_Modulo_ComTurma"
        End Sub
    End Class

End Namespace
