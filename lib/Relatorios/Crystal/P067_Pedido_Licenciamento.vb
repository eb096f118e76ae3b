' Layout InovarAlunos.Relatorios.Crystal.P067_Pedido_Licenciamento: the report view and the data types its callers fill.

Namespace InovarAlunos.Relatorios.Crystal

    Public Class P067_Pedido_Licenciamento
        Inherits CrystalDecisions.CrystalReports.Engine.ReportClass

        Public Sub New()
            Name = "P067_Pedido_Licenciamento"
        End Sub
    End Class

End Namespace
