' Layout family Relatorios.Alunos.EB147: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB147

    ''' <summary>
    ''' Holds every value the EB147 layout receives in one object. DataNascimento is a Date and
    ''' NProcesso an Integer, so when unset they hold their type defaults (midnight of 1 January of
    ''' year 1, and 0) rather than Nothing.
    ''' </summary>
    Public Class Formula

        Public Property AnoLetivo_Conclusao As String
        Public Property Concelho As Object
        Public Property Curso As String
        Public Property Data As String
        Public Property DataDespacho As String
        Public Property DataNascimento As Date
        Public Property Estrangeiro As Object
        Public Property Freguesia As Object
        Public Property IDRelatorio As String
        Public Property Local As String
        Public Property Naturalidade As Object
        Public Property NomeAluno As String
        Public Property NomeEscola As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NProcesso As Integer
        Public Property TipoOrgao As String
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB147"
            DocumentName = "EB147"
        End Sub

        ''' <summary>
        ''' Unlike the AddSource methods of the other layouts, this passes the single Formula
        ''' through Conteudo.Recebe, under the key "formula".
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB147.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
