' Layout family Relatorios.Alunos.EB004b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB004b

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB004b"
            DocumentName = "EB004b"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB004.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(valor1 As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "valor1", valor1)
        End Sub

        Public Sub SetToReport()
        End Sub
    End Class

End Namespace
