' Layout family Relatorios.Alunos.EB106: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB106

    ''' <summary>
    ''' Every member is a String, including Ano and FKciclo, so numeric values must be turned into
    ''' text by the caller.
    ''' </summary>
    Public Class Construtor

        Public Property Alunos As String
        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property CicloEnsino As String
        Public Property FKciclo As String
        Public Property IDRelatorio As String
        Public Property NomeEscola As String
        Public Property Turma As String
    End Class

    Public Class Formula

        Public Property Data1 As String
        Public Property Data2 As String
        ''' <summary>
        ''' Typed Object, so nothing at compile time ties it to the nested Dados type.
        ''' </summary>
        Public Property Lista As Object

        ''' <summary>
        ''' Integer members default to 0 and String members to Nothing, so a partly filled row holds
        ''' 0 for NumeroOrdem, Processo or Idade rather than an empty value.
        ''' </summary>
        Public Class Dados
            Public Property NumeroOrdem As Integer
            Public Property Processo As Integer
            Public Property Nome As String
            Public Property DataNascimento As String
            Public Property Idade As Integer
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB106"
            DocumentName = "EB106"
        End Sub

        Public Sub New(cons As Global.Relatorios.Alunos.EB106.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cons", cons)
        End Sub

        Public Sub SetToReport(f1 As Global.Relatorios.Alunos.EB106.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "f1", f1)
        End Sub
    End Class

End Namespace
