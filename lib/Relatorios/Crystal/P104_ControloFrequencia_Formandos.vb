' Layout InovarProfissionalDAL.Reporting.P104_ControloFrequencia_Formandos: the report view its caller (P104) fills.

Namespace InovarProfissionalDAL.Reporting

    ''' <summary>
    ''' Declared in InovarProfissionalDAL.Reporting rather than InovarAlunos.Relatorios.Crystal like
    ''' the classes beside it, so callers reach it through that namespace.
    ''' </summary>
    Public Class P104_ControloFrequencia_Formandos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        ''' <summary>
        ''' Registers Subreport1 and Subreport2 after setting Name.
        ''' </summary>
        Public Sub New()
            Name = "P104_ControloFrequencia_Formandos"
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport1"})
            Subreports.Add(New CrystalDecisions.CrystalReports.Engine.ReportDocument() With {.Name = "Subreport2"})
        End Sub
    End Class

End Namespace
