' Layout InovarAlunos.Relatorios.Crystal.P071b_Mapa_Faltas_MedidasCorrectivas: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P071b_Mapa_Faltas_MedidasCorrectivas
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P071b_Mapa_Faltas_MedidasCorrectivas"
        End Sub
    End Class

End Namespace
