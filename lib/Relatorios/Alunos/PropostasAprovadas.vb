' Layout family Relatorios.Alunos.PropostasAprovadas: the chart of the approved proposals of the class
' plan (PAA), as a report book with one report whose rows are the values of the chart.

Namespace Relatorios.Alunos.PropostasAprovadas

    ''' <summary>The data of the chart: its title, the categories and one series of values for each.</summary>
    Public Class DadosDoGrafico
        Public Property Titulo As String
        Public Property Categorias As New List(Of String)
        Public Property Series As New List(Of SerieDoGrafico)
    End Class

    Public Class SerieDoGrafico
        Public Property Nome As String
        Public Property Valores As New List(Of Decimal)
    End Class

    ''' <summary>One value of the chart: category, series and value.</summary>
    Public Class LinhaDoGrafico
        Public Property Categoria As String
        Public Property Serie As String
        Public Property Valor As Decimal
    End Class

    Public Module PAA

        ''' <summary>
        ''' The report book of the chart: the header values as parameters and one row per category and
        ''' series (value 0 where a series has none; such rows are left out unless mostrarVazios); with
        ''' mostrarTotais, a row "Total" per series.
        ''' </summary>
        Public Function PAAGetReport(dados As DadosDoGrafico, mostrarVazios As Boolean, mostrarTotais As Boolean, anoLetivoTexto As String, nomeDaTurma As String,
                                     directorTurma As String, escola As String, tituloReport As String) As Telerik.Reporting.ReportBook
            If dados Is Nothing Then Return Nothing
            Dim linhas As New List(Of LinhaDoGrafico)
            Dim categorias = If(dados.Categorias, New List(Of String))
            For Each serie In If(dados.Series, New List(Of SerieDoGrafico))
                Dim valores = If(serie.Valores, New List(Of Decimal))
                For i = 0 To categorias.Count - 1
                    Dim v = If(i < valores.Count, valores(i), 0D)
                    If v <> 0 OrElse mostrarVazios Then linhas.Add(New LinhaDoGrafico With {.Categoria = categorias(i), .Serie = serie.Nome, .Valor = v})
                Next
                If mostrarTotais Then linhas.Add(New LinhaDoGrafico With {.Categoria = "Total", .Serie = serie.Nome, .Valor = valores.Take(categorias.Count).Sum()})
            Next

            Dim titulo = If(String.IsNullOrEmpty(tituloReport), dados.Titulo, tituloReport)
            Dim report As New Telerik.Reporting.Report() With {.Name = "PAA", .DocumentName = titulo}
            Conteudo.Recebe(report, "Titulo", If(titulo, ""))
            Conteudo.Recebe(report, "AnoLetivo", If(anoLetivoTexto, ""))
            Conteudo.Recebe(report, "Turma", If(nomeDaTurma, ""))
            Conteudo.Recebe(report, "DirectorTurma", If(directorTurma, ""))
            Conteudo.Recebe(report, "Escola", If(escola, ""))
            Conteudo.AcrescentaDados(report, "Dados", linhas)

            Dim book As New Telerik.Reporting.ReportBook() With {.Name = "PAA", .DocumentName = titulo}
            book.Reports.Add(report)
            Return book
        End Function

    End Module

End Namespace
