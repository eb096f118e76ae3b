' Layout InovarAlunos.Relatorios.Crystal.P084_Registo_Individual_SemRubricas: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P084_Registo_Individual_SemRubricas
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P084_Registo_Individual_SemRubricas"
        End Sub
    End Class

End Namespace
