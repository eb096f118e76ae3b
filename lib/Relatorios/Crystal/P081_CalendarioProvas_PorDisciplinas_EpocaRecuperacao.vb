' Layout InovarAlunos.Relatorios.Crystal.P081_CalendarioProvas_PorDisciplinas_EpocaRecuperacao: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P081_CalendarioProvas_PorDisciplinas_EpocaRecuperacao
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Sets the report's Name first, then registers two empty subreport documents, the only
        ''' setup this class adds to its inherited ReportClass.
        ''' </summary>
        Public Sub New()
            Name = "P081_CalendarioProvas_PorDisciplinas_EpocaRecuperacao"
            ' Each subreport is a new, empty ReportDocument told apart only by its Name, so the
            ' two names must stay different.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
