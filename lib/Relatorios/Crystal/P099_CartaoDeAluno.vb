' Layout InovarAlunos.Relatorios.Crystal.P099_CartaoDeAluno: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P099_CartaoDeAluno
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P099_CartaoDeAluno"
        End Sub
    End Class

End Namespace
