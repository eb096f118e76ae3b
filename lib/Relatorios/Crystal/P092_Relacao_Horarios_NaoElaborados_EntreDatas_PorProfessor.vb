' Layout InovarAlunos.Relatorios.Crystal.P092_Relacao_Horarios_NaoElaborados_EntreDatas_PorProfessor: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' Only the constructor sets this ReportClass subclass apart; it holds no fields or properties.
    ''' </summary>
    Public Class P092_Relacao_Horarios_NaoElaborados_EntreDatas_PorProfessor
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' The subreport names are plain strings, so renaming Subreport1 or Subreport2 here changes
        ''' the name that any lookup of that entry by name has to use.
        ''' </summary>
        Public Sub New()
            Name = "P092_Relacao_Horarios_NaoElaborados_EntreDatas_PorProfessor"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
