' Layout Relatorios.Profissional.P49a: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    Public Class P49a
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P49a"
            DocumentName = "P49a"
        End Sub

        Public Sub New(constru As Global.Relatorios.Profissional.P49.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constru", constru)
        End Sub

        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub
    End Class

End Namespace
