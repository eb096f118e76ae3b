' Layout InovarAlunos.Relatorios.Crystal.P107_Relacao_Sumarios_NaoElaborados_DoDia: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' ReportClass subclass with no members besides its constructor.
    ''' </summary>
    Public Class P107_Relacao_Sumarios_NaoElaborados_DoDia
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Each of the two added entries is a new ReportDocument whose only set property is its
        ''' Name, either Subreport1 or Subreport2.
        ''' </summary>
        Public Sub New()
            Name = "P107_Relacao_Sumarios_NaoElaborados_DoDia"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
