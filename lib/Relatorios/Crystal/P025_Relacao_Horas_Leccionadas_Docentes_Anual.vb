' Layout InovarAlunos.Relatorios.Crystal.P025_Relacao_Horas_Leccionadas_Docentes_Anual: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P025_Relacao_Horas_Leccionadas_Docentes_Anual
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Names the report, then adds two new, empty ReportDocument entries, Subreport1 before
        ''' Subreport2, so each instance of this class gets its own pair.
        ''' </summary>
        Public Sub New()
            Name = "P025_Relacao_Horas_Leccionadas_Docentes_Anual"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
