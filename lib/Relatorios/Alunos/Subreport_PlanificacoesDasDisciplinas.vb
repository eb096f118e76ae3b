' Layout Relatorios.Alunos.Subreport_PlanificacoesDasDisciplinas: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Passes every value a caller supplies to Conteudo.Recebe, which files it by runtime type as a
    ''' report parameter, data rows, field text boxes or a sub-report, and skips any argument that
    ''' is Nothing.
    ''' </summary>
    Public Class Subreport_PlanificacoesDasDisciplinas
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_PlanificacoesDasDisciplinas"
            DocumentName = "Subreport_PlanificacoesDasDisciplinas"
        End Sub

        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, titulo As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            ' A String counts as a plain value in Recebe, so titulo sets the report parameter
            ' named "titulo".
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
        End Sub

        Public Sub SetToReport(d As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas.Dados))
            ' Recebe keeps the result of EB207_PlanificacaoDasDisciplinas.Linhas(d) under the name
            ' "d", not the list d itself.
            Global.Relatorios.Conteudo.Recebe(Me, "d", Global.Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas.Linhas(d))
        End Sub
    End Class

End Namespace
