' Layout InovarAlunos.Relatorios.Crystal.EB070b_Graficos: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' When constructed, sets the report name and registers three empty, named subreport documents.
    ''' </summary>
    Public Class EB070b_Graficos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "EB070b_Graficos"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
            ' Logo is registered after the two numbered subreports.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Logo"})
        End Sub
    End Class

End Namespace
