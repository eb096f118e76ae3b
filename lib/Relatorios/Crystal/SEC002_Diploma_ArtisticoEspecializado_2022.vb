' Layout InovarAlunos.Relatorios.Crystal.SEC002_Diploma_ArtisticoEspecializado_2022: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class SEC002_Diploma_ArtisticoEspecializado_2022
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "SEC002_Diploma_ArtisticoEspecializado_2022"
        End Sub
    End Class

End Namespace
