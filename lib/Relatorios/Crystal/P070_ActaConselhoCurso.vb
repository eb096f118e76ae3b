' Layout InovarAlunos.Relatorios.Crystal.P070_ActaConselhoCurso: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P070_ActaConselhoCurso
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P070_ActaConselhoCurso"
        End Sub
    End Class

End Namespace
