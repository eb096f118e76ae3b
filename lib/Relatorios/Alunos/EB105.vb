' Layout Relatorios.Alunos.EB105: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB105
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB105"
            DocumentName = "EB105"
        End Sub

        Public Sub New(valor1 As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport(_relatorio As String)
            Global.Relatorios.Conteudo.Recebe(Me, "_relatorio", _relatorio)
        End Sub
    End Class

End Namespace
