' Layout family Relatorios.Alunos.EB139: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB139

    Public Class Formula

        Public Property AnoLetivo As String
        Public Property AnoTurma As String
        Public Property IDRelatorio As String
        ''' <summary>
        ''' Starts as an empty list, so a new Formula never has it as Nothing and callers can Add
        ''' rows at once.
        ''' </summary>
        Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB139.Formula.Dados) = New System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB139.Formula.Dados)

        ''' <summary>
        ''' All members are String, so identifiers such as NumNIF, NumNib or NumUtente keep their
        ''' leading zeros instead of being held as numbers.
        ''' </summary>
        Public Class Dados

            Public Property DataNascimento As String
            Public Property Nome As String
            Public Property NProcesso As String
            Public Property NumBI As String
            Public Property NumNib As String
            Public Property NumNIF As String
            Public Property NumSS As String
            Public Property NumUtente As String
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB139"
            DocumentName = "EB139"
        End Sub

        ''' <summary>
        ''' Only data input; the whole Formula, list included, goes to Recebe under "formula".
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB139.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
