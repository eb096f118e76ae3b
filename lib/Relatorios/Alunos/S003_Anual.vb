' Layout family Relatorios.Alunos.S003_Anual: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.S003_Anual

    Public Class Formula

        Public Property Alienas As String
        Public Property Ano As String
        Public Property AnoLetivo As String
        Public Property DTNome As String
        Public Property Escola As String
        Public Property ListaDados As System.Collections.Generic.List(Of Global.Relatorios.Alunos.S003_Anual.Formula.Dados)
        Public Property NomeCurso As Object
        Public Property OrgaoGestao As String
        Public Property Secretario As String
        Public Property Turma As String

        Public Class Dados

            Public Property Averbamentos As Object
            Public Property NMatricula As Object
            Public Property NProcesso As Object
            Public Property Nome As Object
        End Class
    End Class

    Public Enum Organizacao
        Anual
        Semestre
        Trimestre
    End Enum

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "S003_Anual"
            DocumentName = "S003_Anual"
        End Sub

        Public Sub New(_organizacao As Global.Relatorios.Alunos.S003_Anual.Organizacao, valor2 As String, mostraLogoFSE As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "_organizacao", _organizacao)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
            Global.Relatorios.Conteudo.Recebe(Me, "mostraLogoFSE", mostraLogoFSE)
        End Sub

        Public Sub SetToReport(formula As Global.Relatorios.Alunos.S003_Anual.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
