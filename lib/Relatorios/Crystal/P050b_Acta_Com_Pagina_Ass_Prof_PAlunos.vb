' Layout InovarAlunos.Relatorios.Crystal.P050b_Acta_Com_Pagina_Ass_Prof_PAlunos: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P050b_Acta_Com_Pagina_Ass_Prof_PAlunos
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P050b_Acta_Com_Pagina_Ass_Prof_PAlunos"
        End Sub
    End Class

End Namespace
