' Layout InovarAlunos.Relatorios.Crystal.SEC017_Certificado: the report view of the secondary-course certificate (S17).

Namespace InovarAlunos.Relatorios.Crystal

    Public Class SEC017_Certificado
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "SEC017_Certificado"
        End Sub
    End Class

End Namespace
