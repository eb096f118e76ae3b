' Layout InovarAlunos.Relatorios.Crystal.P44_Mapa_Estatistico_Faltas_Ano_Lectivo_Disciplina: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' ReportClass subclass that is configured only through its constructor.
    ''' </summary>
    Public Class P44_Mapa_Estatistico_Faltas_Ano_Lectivo_Disciplina
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Assigns the report's Name, then creates two fresh ReportDocument entries for each
        ''' instance, Subreport1 and then Subreport2.
        ''' </summary>
        Public Sub New()
            Name = "P44_Mapa_Estatistico_Faltas_Ano_Lectivo_Disciplina"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
