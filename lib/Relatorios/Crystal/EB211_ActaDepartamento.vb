' Layout InovarAlunos.Relatorios.Crystal.EB211_ActaDepartamento: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Unlike the classes that add two subreport entries, this one adds five named subreport
    ''' documents in its constructor.
    ''' </summary>
    Public Class EB211_ActaDepartamento
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Sets the report name first, then adds five entries, whose order in Subreports follows
        ''' the Add calls, from EB_Cabecalho_Oficial_1 first to Sub_EB_rodape_A4_vertical_3 last.
        ''' </summary>
        Public Sub New()
            Name = "EB211_ActaDepartamento"
            ' Each entry is a new ReportDocument that carries only its Name.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB_Cabecalho_Oficial_1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "CR_OrdemTrabalhos"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "EB211_ActaDepartamento_Docentes"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Sub_AsuntosTratadosDeliberados"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Sub_EB_rodape_A4_vertical_3"})
        End Sub
    End Class

End Namespace
