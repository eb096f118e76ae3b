' Layout InovarAlunos.Relatorios.Crystal.P099_Convocatoria: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' ReportClass subclass whose constructor registers four subreport entries instead of the two
    ''' that many of the classes beside it add.
    ''' </summary>
    Public Class P099_Convocatoria
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Entries are added in the order Subreport1, Subreport2, Subreport3,
        ''' CR_OrdemTrabalhos.rpt; the last name keeps its .rpt suffix as part of the string.
        ''' </summary>
        Public Sub New()
            Name = "P099_Convocatoria"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport3"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "CR_OrdemTrabalhos.rpt"})
        End Sub
    End Class

End Namespace
