' Turns the PAA service's JSON into a class-plan report book, returning Nothing whenever parsing
' or report building throws.
Imports EnsinoBasico
Imports Relatorios.Alunos.PropostasAprovadas
Imports Telerik.Reporting

Namespace Global.PlanoDeTurma
Public Class BuildPAA

    Public Shared Function GetRPT(pk As String, anoLetivoTexto As String, nomeDaTurma As String, directorTurma As String, escola As String, TituloReport As String) As ReportBook
        Try
            ' Newtonsoft deserialises the body first, and that result is passed on to ServiceStack
            ' to read as DadosDoGrafico.
            Dim prettyJson = Newtonsoft.Json.JsonConvert.DeserializeObject(pk)
            Dim dto = ServiceStack.Text.JsonSerializer.DeserializeFromString(Of DadosDoGrafico)(prettyJson)
            Return PAAGetReport(dto, False, True, anoLetivoTexto, nomeDaTurma, directorTurma, escola, TituloReport)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
End Namespace
