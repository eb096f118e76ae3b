' Layout InovarAlunos.Relatorios.Crystal.P013a_Registo_Individual_OBS: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P013a_Registo_Individual_OBS
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P013a_Registo_Individual_OBS"
        End Sub
    End Class

End Namespace
