' Layout family Relatorios.Alunos.EB189: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB189

    ''' <summary>
    ''' Formula describes one student row with identity fields and an assessment entry. Relatorio,
    ''' the Telerik report "EB189", takes its data through one call. SetToReport passes an untyped
    ''' value under "l", then a legend string under "legenda", both through Conteudo.Recebe.
    ''' </summary>
    Public Class Formula

        ''' <summary>
        ''' Ano, Concelho, DataNota, Disciplina, NomeModulo and Nota are Object, so no type is
        ''' enforced and any of them may hold Nothing.
        ''' </summary>
        Public Property Ano As Object
        Public Property Concelho As Object
        Public Property DataNascimento As String
        Public Property DataNota As Object
        Public Property DesignacaoServicos As String
        Public Property Disciplina As Object
        Public Property Freguesia As String
        Public Property IDRelatorio As String
        Public Property Nome As String
        Public Property NomeCurso As String
        Public Property NomeMae As String
        Public Property NomeModulo As Object
        Public Property NomePai As String
        Public Property NomeServicos As String
        Public Property Nota As Object
        Public Property NProcesso As String
        Public Property NumeroModulo As String
        Public Property NumIdentificacao As String
        Public Property TipoIdentificacao As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB189"
            DocumentName = "EB189"
        End Sub

        ''' <summary>
        ''' l is Object, so nothing here checks that it holds Formula rows.
        ''' </summary>
        Public Sub SetToReport(l As Object, legenda As String)
            Global.Relatorios.Conteudo.Recebe(Me, "l", l)
            Global.Relatorios.Conteudo.Recebe(Me, "legenda", legenda)
        End Sub
    End Class

End Namespace
