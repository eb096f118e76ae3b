' Layout InovarAlunos.Relatorios.Crystal.P091_Relacao_Horarios_NaoElaborados_EntreDatas: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Set up the same way as the P090 class except for its Name string; it overrides nothing from
    ''' ReportClass.
    ''' </summary>
    Public Class P091_Relacao_Horarios_NaoElaborados_EntreDatas
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Each new instance gets its own two blank ReportDocument objects, because they are
        ''' created inside the constructor.
        ''' </summary>
        Public Sub New()
            Name = "P091_Relacao_Horarios_NaoElaborados_EntreDatas"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
