' Layout InovarAlunos.Relatorios.Crystal.P070_ActaConselhoCurso_Com_Pagina_Ass_Prof: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P070_ActaConselhoCurso_Com_Pagina_Ass_Prof
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P070_ActaConselhoCurso_Com_Pagina_Ass_Prof"
        End Sub
    End Class

End Namespace
