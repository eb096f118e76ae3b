' Layout Relatorios.Alunos.EB009b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB009b
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB009b"
            DocumentName = "EB009b"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB009.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub
    End Class

End Namespace
