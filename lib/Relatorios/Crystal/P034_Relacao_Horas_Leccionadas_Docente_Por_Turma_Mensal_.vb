' Layout InovarAlunos.Relatorios.Crystal.P034_Relacao_Horas_Leccionadas_Docente_Por_Turma_Mensal_: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P034_Relacao_Horas_Leccionadas_Docente_Por_Turma_Mensal_
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            ' The report name keeps the class name's trailing underscore exactly.
            Name = "P034_Relacao_Horas_Leccionadas_Docente_Por_Turma_Mensal_"
            ' Adds two new ReportDocument entries, Subreport1 then Subreport2, each carrying
            ' nothing but its name.
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
