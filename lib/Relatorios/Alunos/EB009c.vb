' Layout Relatorios.Alunos.EB009c: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB009c
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB009c"
            DocumentName = "EB009c"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB009.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(byAnoEscolar As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "byAnoEscolar", byAnoEscolar)
        End Sub
    End Class

End Namespace
