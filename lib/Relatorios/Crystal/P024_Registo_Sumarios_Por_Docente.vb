' Layout InovarAlunos.Relatorios.Crystal.P024_Registo_Sumarios_Por_Docente: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P024_Registo_Sumarios_Por_Docente
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P024_Registo_Sumarios_Por_Docente"
        End Sub
    End Class

End Namespace
