' Layout family Relatorios.Alunos.EB129: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB129

    ''' <summary>
    ''' AnoLetivo and IDRelatorio are String, while Ano, Turma and ListaDados are Object and take
    ''' any value.
    ''' </summary>
    Public Class Formula

        Public Property Ano As Object
        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
        Public Property ListaDados As Object
        Public Property Turma As Object
    End Class

    Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB129"
            DocumentName = "EB129"
        End Sub

        ''' <summary>
        ''' Only data input, as the report has no valued constructor; the Formula goes to Recebe
        ''' under "formula".
        ''' </summary>
        Public Sub SetToReport(formula As Global.Relatorios.Alunos.EB129.Formula)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
        End Sub
    End Class

End Namespace
