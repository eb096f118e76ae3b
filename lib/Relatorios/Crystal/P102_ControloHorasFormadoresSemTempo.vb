' Layout InovarAlunos.Relatorios.Crystal.P102_ControloHorasFormadoresSemTempo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P102_ControloHorasFormadoresSemTempo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P102_ControloHorasFormadoresSemTempo"
        End Sub
    End Class

End Namespace
