' Layout InovarAlunos.Relatorios.Crystal.EB135_RelatorioFinalPeriodoDisciplinaAnos: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' When constructed, sets the report name and registers fourteen subreport documents. Each is a
    ''' new, empty ReportDocument with only its Name set. Twelve of the names form a regular grid,
    ''' and two names ending in ".rpt" close the list.
    ''' </summary>
    Public Class EB135_RelatorioFinalPeriodoDisciplinaAnos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB135_RelatorioFinalPeriodoDisciplinaAnos"
            ' The twelve names follow one pattern. The suffixes Pri, Seg, Ter and Sec, in that
            ' order, appear under each of the prefixes Sub, SubSucInsuc and SubGrafico.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubPriCiclo"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubSegCiclo"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubTerCiclo"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubSec"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubSucInsucPri"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubSucInsucSeg"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubSucInsucTer"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubSucInsucSec"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubGraficoPri"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubGraficoSeg"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubGraficoTer"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "SubGraficoSec"})
            ' These two names, ".rpt" ending included, match the last two registered by
            ' EB135_RelatorioFinalPeriodo.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB_Cabecalho_Oficial_1.rpt"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Sub_EB_rodape_A4_vertical_3.rpt"})
        End Sub
    End Class

End Namespace
