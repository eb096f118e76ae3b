' Layout family Relatorios.Alunos.EB104: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB104

    ''' <summary>
    ''' Set-up values handed in once through the Relatorio constructor; IDRelatorio also appears on
    ''' Formula, and nothing here keeps the two equal.
    ''' </summary>
    Public Class Construtor

        Public Property Escola As String
        Public Property IDRelatorio As String
    End Class

    Public Class Formula

        Public Property Ano As String
        Public Property Concelho As Object
        Public Property DataNascimento As String
        ''' <summary>
        ''' Has no initialiser, unlike the ListaDados lists declared with New, so it is Nothing on a
        ''' new Formula and a caller must assign a list before adding to it.
        ''' </summary>
        Public Property Disciplinas As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB104.Formula.Disciplina)
        Public Property Estrangeiro As Object
        Public Property Freguesia As Object
        Public Property IDRelatorio As String
        Public Property Naturalidade As Object
        Public Property NomeAluno As String
        Public Property NomeMae As String
        Public Property NomePai As String
        Public Property NumDoc As String
        Public Property Transita As Boolean

        Public Class Disciplina
        End Class
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB104"
            DocumentName = "EB104"
        End Sub

        ''' <summary>
        ''' Calls New() first, so the report already carries the name EB104 when constr reaches
        ''' Recebe.
        ''' </summary>
        Public Sub New(constr As Global.Relatorios.Alunos.EB104.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constr", constr)
        End Sub

        Public Sub SetToReport(dadosFormula As Global.Relatorios.Alunos.EB104.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosFormula", dadosFormula)
        End Sub
    End Class

End Namespace
