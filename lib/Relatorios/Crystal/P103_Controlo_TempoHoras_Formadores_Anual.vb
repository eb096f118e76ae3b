' Layout InovarAlunos.Relatorios.Crystal.P103_Controlo_TempoHoras_Formadores_Anual: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Adds nothing to ReportClass apart from the setup done in the constructor.
    ''' </summary>
    Public Class P103_Controlo_TempoHoras_Formadores_Anual
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Name is set before the two subreport entries are added, and both entries are new
        ''' ReportDocument objects with only Name filled in.
        ''' </summary>
        Public Sub New()
            Name = "P103_Controlo_TempoHoras_Formadores_Anual"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
