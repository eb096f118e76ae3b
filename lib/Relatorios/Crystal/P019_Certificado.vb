' Layout InovarAlunos.Relatorios.Crystal.P019_Certificado: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P019_Certificado
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P019_Certificado"
        End Sub
    End Class

End Namespace
