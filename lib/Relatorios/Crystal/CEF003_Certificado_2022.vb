' Layout InovarAlunos.Relatorios.Crystal.CEF003_Certificado_2022: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' When constructed, sets the report name and registers five subreport documents. Each is a
    ''' new, empty ReportDocument with only its Name set.
    ''' </summary>
    Public Class CEF003_Certificado_2022
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "CEF003_Certificado_2022"
            ' All five names here are numbered, Subreport1 to Subreport5, with no Header or Footer
            ' entry.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport3"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport4"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport5"})
        End Sub
    End Class

End Namespace
