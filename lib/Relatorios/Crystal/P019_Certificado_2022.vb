' Layout InovarAlunos.Relatorios.Crystal.P019_Certificado_2022: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P019_Certificado_2022
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P019_Certificado_2022"
        End Sub
    End Class

End Namespace
