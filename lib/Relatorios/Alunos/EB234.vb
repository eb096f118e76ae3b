' Layout Relatorios.Alunos.EB234: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB234
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB234"
            DocumentName = "EB234"
        End Sub

        Public Sub AddSourceToAtividades(lista As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "lista", lista)
        End Sub
    End Class

End Namespace
