' Layout Relatorios.Profissional.P125_Moita: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    Public Class P125_Moita
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P125_Moita"
            DocumentName = "P125_Moita"
        End Sub

        Public Sub New(cabec As Object, tabela As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cabec", cabec)
            Global.Relatorios.Conteudo.Recebe(Me, "tabela", tabela)
        End Sub
    End Class

End Namespace
