' Layout InovarAlunos.Relatorios.Crystal.P084_Registo_Individual_SemRubricas_Black_OBS: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P084_Registo_Individual_SemRubricas_Black_OBS
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P084_Registo_Individual_SemRubricas_Black_OBS"
        End Sub
    End Class

End Namespace
