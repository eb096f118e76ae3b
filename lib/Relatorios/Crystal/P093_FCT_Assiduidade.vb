' Layout InovarAlunos.Relatorios.Crystal.P093_FCT_Assiduidade: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P093_FCT_Assiduidade
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P093_FCT_Assiduidade"
        End Sub
    End Class

End Namespace
