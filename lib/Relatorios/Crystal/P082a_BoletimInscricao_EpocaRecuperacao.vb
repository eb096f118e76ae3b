' Layout InovarAlunos.Relatorios.Crystal.P082a_BoletimInscricao_EpocaRecuperacao: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P082a_BoletimInscricao_EpocaRecuperacao
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P082a_BoletimInscricao_EpocaRecuperacao"
        End Sub
    End Class

End Namespace
