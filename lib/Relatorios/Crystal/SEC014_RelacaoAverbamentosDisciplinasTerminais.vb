' Layout InovarAlunos.Relatorios.Crystal.SEC014_RelacaoAverbamentosDisciplinasTerminais: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Holds no fields; only the constructor below sets it up.
    ''' </summary>
    Public Class SEC014_RelacaoAverbamentosDisciplinasTerminais
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Name is assigned, and then Subreport1 and Subreport2 are added as blank ReportDocument
        ''' objects created for this instance.
        ''' </summary>
        Public Sub New()
            Name = "SEC014_RelacaoAverbamentosDisciplinasTerminais"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
