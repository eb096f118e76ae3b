' Layout InovarAlunos.Relatorios.Crystal.P083_CalendarioProvas_Diario_EpocaRecuperacao: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P083_CalendarioProvas_Diario_EpocaRecuperacao
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Gives the report its Name, then adds two blank subreport documents; nothing else is set
        ''' up here.
        ''' </summary>
        Public Sub New()
            Name = "P083_CalendarioProvas_Diario_EpocaRecuperacao"
            ' Both entries are plain ReportDocument objects, so their Name values, Subreport1 and
            ' Subreport2, are what tell them apart.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
