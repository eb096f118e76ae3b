' Layout InovarAlunos.Relatorios.Crystal.P113_MonitorizacaoIndisciplina: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' ReportClass subclass that registers four subreport entries with mixed naming styles.
    ''' </summary>
    Public Class P113_MonitorizacaoIndisciplina
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Entries are added as Subreport1, sub1, sub2 and Sub_EB_rodape_A4_vertical_3.rpt; the
        ''' lowercase sub1 and sub2 and the .rpt suffix are part of the names, so any lookup by name
        ''' has to use them as written.
        ''' </summary>
        Public Sub New()
            Name = "P113_MonitorizacaoIndisciplina"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "sub1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "sub2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Sub_EB_rodape_A4_vertical_3.rpt"})
        End Sub
    End Class

End Namespace
