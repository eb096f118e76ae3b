' Layout InovarAlunos.Relatorios.Crystal.P031_Registo_Comportamentos_Por_Docente: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Has no fields or methods of its own; the constructor sets the report name and the two
    ''' subreport entries once per instance.
    ''' </summary>
    Public Class P031_Registo_Comportamentos_Por_Docente
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P031_Registo_Comportamentos_Por_Docente"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
