' Layout InovarAlunos.Relatorios.Crystal.P033_Mapa_Comparativo_Horas_Previstas_Dadas: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P033_Mapa_Comparativo_Horas_Previstas_Dadas
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' The Name string matches the class name exactly, and each of the two entries that follow
        ''' is a new ReportDocument identified only as Subreport1 or Subreport2.
        ''' </summary>
        Public Sub New()
            Name = "P033_Mapa_Comparativo_Horas_Previstas_Dadas"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
