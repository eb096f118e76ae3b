' Layout InovarAlunos.Relatorios.Crystal.P135_RelatorioFinalPeriodo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Report class with the most subreport entries among these classes, fifteen in all, every one
    ''' created in the constructor.
    ''' </summary>
    Public Class P135_RelatorioFinalPeriodo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P135_RelatorioFinalPeriodo"
            ' The EB135 names come in two spellings, such as EB135_SubA and EB135_Sub_a or
            ' EB135_SubC2 and EB135_Sub_c2; these are separate strings and separate entries, so
            ' merging or renaming one changes which entry that name refers to.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubA"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubC"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubC2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubC3"})
            ' SubF and SubE are added before SubD and SubD2, so the order of insertion does not
            ' follow the letters.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubF"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubE"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_c2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_c3"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_c4"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubD"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubD2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_a"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_c"})
            ' The last two entries keep their .rpt suffix; Sub_EB_rodape_A4_vertical_3.rpt is also
            ' registered by the P113 class, but each constructor creates its own ReportDocument
            ' for it.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB_Cabecalho_Oficial_1.rpt"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Sub_EB_rodape_A4_vertical_3.rpt"})
        End Sub
    End Class

End Namespace
