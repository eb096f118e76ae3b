' Layout InovarAlunos.Relatorios.Crystal.P03c_Epoca_Recuperacao_Faltaram: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P03c_Epoca_Recuperacao_Faltaram
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P03c_Epoca_Recuperacao_Faltaram"
        End Sub
    End Class

End Namespace
