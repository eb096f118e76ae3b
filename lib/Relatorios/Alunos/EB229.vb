' Layout Relatorios.Alunos.EB229: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB229
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB229"
            DocumentName = "EB229"
        End Sub

        Public Sub New(construtorRelatorio As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtorRelatorio", construtorRelatorio)
        End Sub

        Public Sub SetToReport(listaDados As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "listaDados", listaDados)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property NumeroAluno As Global.Relatorios.Alunos.Enums.NumeroAluno
            Public Property Turma As String
        End Class

        Public Class Dados

            Public Sub New()
            End Sub

            Public Sub New(nomeAluno As String, toString As String, valor3 As Object, valor4 As Object, valor5 As Object)
            End Sub
        End Class
    End Class

End Namespace
