' Layout InovarAlunos.Relatorios.Crystal.EB144_Relacao_Horarios_NaoElaborados_DoDiaA: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class EB144_Relacao_Horarios_NaoElaborados_DoDiaA
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB144_Relacao_Horarios_NaoElaborados_DoDiaA"
        End Sub
    End Class

End Namespace
