' Layout Relatorios.Alunos.EB058b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB058b
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB058b"
            DocumentName = "EB058b"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB058.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        Public Sub AddSource(dt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dt", dt)
        End Sub
    End Class

End Namespace
