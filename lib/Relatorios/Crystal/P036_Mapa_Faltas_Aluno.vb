' Layout InovarAlunos.Relatorios.Crystal.P036_Mapa_Faltas_Aluno: the report view its caller (P036) fills.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P036_Mapa_Faltas_Aluno
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Sets the report name, then appends two new, empty ReportDocument entries named
        ''' Subreport1 and Subreport2, in that order.
        ''' </summary>
        Public Sub New()
            Name = "P036_Mapa_Faltas_Aluno"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
