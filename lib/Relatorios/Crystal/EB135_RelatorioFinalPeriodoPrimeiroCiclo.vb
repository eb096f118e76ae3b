' Layout InovarAlunos.Relatorios.Crystal.EB135_RelatorioFinalPeriodoPrimeiroCiclo: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' When constructed, sets the report name and registers thirteen subreport documents. Each is a
    ''' new, empty ReportDocument with only its Name set. The list closely follows
    ''' EB135_RelatorioFinalPeriodo but differs from it in two entries.
    ''' </summary>
    Public Class EB135_RelatorioFinalPeriodoPrimeiroCiclo
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB135_RelatorioFinalPeriodoPrimeiroCiclo"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubA"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubC"})
            ' This name is spelled EB135_SubC_2. EB135_RelatorioFinalPeriodo registers
            ' EB135_SubC2, which is a different string.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubC_2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubF"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubE"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_c2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_c3"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_c4"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubD"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_SubD2"})
            ' EB135_Sub_a is the last EB135 name here. Unlike EB135_RelatorioFinalPeriodo, this
            ' list has no EB135_Sub_c entry.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB135_Sub_a"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB_Cabecalho_Oficial_1.rpt"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Sub_EB_rodape_A4_vertical_3.rpt"})
        End Sub
    End Class

End Namespace
