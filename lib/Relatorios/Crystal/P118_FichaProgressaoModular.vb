' Layout InovarAlunos.Relatorios.Crystal.P118_FichaProgressaoModular: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P118_FichaProgressaoModular
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P118_FichaProgressaoModular"
        End Sub
    End Class

End Namespace
