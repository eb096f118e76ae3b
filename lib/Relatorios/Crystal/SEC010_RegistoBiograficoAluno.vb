' Layout InovarAlunos.Relatorios.Crystal.SEC010_RegistoBiograficoAluno: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Registers three subreport entries, one more than most of the classes beside it.
    ''' </summary>
    Public Class SEC010_RegistoBiograficoAluno
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Entries are added in numeric order, Subreport1 through Subreport3, each one a new
        ''' ReportDocument with only its Name set.
        ''' </summary>
        Public Sub New()
            Name = "SEC010_RegistoBiograficoAluno"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport3"})
        End Sub
    End Class

End Namespace
