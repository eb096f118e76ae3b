' Layout InovarAlunos.Relatorios.Crystal.P120_ListaGeralTurmas: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P120_ListaGeralTurmas
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P120_ListaGeralTurmas"
        End Sub
    End Class

End Namespace
