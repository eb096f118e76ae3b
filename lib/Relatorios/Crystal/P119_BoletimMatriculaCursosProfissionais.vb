' Layout InovarAlunos.Relatorios.Crystal.P119_BoletimMatriculaCursosProfissionais: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    ''' <summary>
    ''' No members besides the constructor; all other behaviour comes from ReportClass.
    ''' </summary>
    Public Class P119_BoletimMatriculaCursosProfissionais
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Sets Name first, then adds two new empty ReportDocument entries named Subreport1 and
        ''' Subreport2.
        ''' </summary>
        Public Sub New()
            Name = "P119_BoletimMatriculaCursosProfissionais"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
