' Layout InovarAlunos.Relatorios.Crystal.P045_Mapa_Anual_Horas_Sumariadas_Cargo_Docente: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P045_Mapa_Anual_Horas_Sumariadas_Cargo_Docente
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Each construction names the report and adds its own two empty ReportDocument entries, so
        ''' separate instances never share subreport objects.
        ''' </summary>
        Public Sub New()
            Name = "P045_Mapa_Anual_Horas_Sumariadas_Cargo_Docente"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
