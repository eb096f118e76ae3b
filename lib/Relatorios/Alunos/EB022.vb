' Layout Relatorios.Alunos.EB022: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' EB022 has no data constructor, so its single Formula arrives through AddSource.
    ''' </summary>
    Public Class EB022
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB022"
            DocumentName = "EB022"
        End Sub

        ''' <summary>
        ''' Passes the Formula to Conteudo.AcrescentaDados under the key "formula".
        ''' </summary>
        Public Sub AddSource(formula As Global.Relatorios.Alunos.EB022.Formula)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formula", formula)
        End Sub

        ''' <summary>
        ''' Data, Estrangeiro, Naturalidade, NumAluno and TipoDocID are Object, and NumProcesso is
        ''' an Integer that defaults to 0. DataNascimento is held as a String rather than a Date, so
        ''' no date type check applies to it.
        ''' </summary>
        Public Class Formula

            Public Property Ano As String
            Public Property CicloEnsino As String
            Public Property Data As Object
            Public Property DataNascimento As String
            Public Property Estrangeiro As Object
            Public Property frequenta As String
            Public Property IDRelatorio As String
            Public Property Local As String
            Public Property Morada As String
            Public Property Naturalidade As Object
            Public Property NomeAluno As String
            Public Property NomeChefeSA As String
            Public Property NomeEscola As String
            Public Property NomeMae As String
            Public Property NomePai As String
            Public Property NumAluno As Object
            Public Property NumDocID As String
            Public Property NumProcesso As Integer
            Public Property ServicoAdmin As String
            Public Property Situacao As String
            Public Property TipoDocID As Object
            Public Property Turma As String
        End Class
    End Class

End Namespace
