Imports System.IO
Imports System.Text

Namespace ManuaisAjuda.Manuais

    ''' <summary>
    ''' A help manual of the list file (ListaManuais.csv, one manual a line, fields separated by ";":
    ''' file, title, application, keywords and custom keywords, each keyword list separated by ",").
    ''' </summary>
    Public Class Manual
        Public Property Ficheiro As String
        Public Property Titulo As String
        Public Property Aplicacao As String
        Public Property Keywords As New List(Of String)
        Public Property CustomKeywords As New List(Of String)

        ''' <summary>True when every word of the text is in the title, a keyword or a custom keyword (case and accents aside).</summary>
        Public Function Corresponde(texto As String) As Boolean
            If String.IsNullOrWhiteSpace(texto) Then Return True
            Dim alvo = Normaliza(Titulo & " " & String.Join(" ", Keywords) & " " & String.Join(" ", CustomKeywords))
            Return texto.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).All(Function(p) alvo.Contains(Normaliza(p)))
        End Function

        Private Shared Function Normaliza(s As String) As String
            Dim d = If(s, "").Normalize(NormalizationForm.FormD)
            Return New String(d.Where(Function(c) Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark).ToArray()).ToLowerInvariant()
        End Function

        Public Overrides Function ToString() As String
            Return Titulo
        End Function

        ''' <summary>The manuals of the list file; none when it does not exist.</summary>
        Public Shared Function Ler(csvPath As String) As List(Of Manual)
            Dim r As New List(Of Manual)
            If Not File.Exists(csvPath) Then Return r
            For Each linha In File.ReadAllLines(csvPath, Encoding.UTF8)
                If String.IsNullOrWhiteSpace(linha) Then Continue For
                Dim c = linha.Split(";"c)
                If c.Length < 2 OrElse String.Equals(c(0).Trim(), "Ficheiro", StringComparison.OrdinalIgnoreCase) Then Continue For
                r.Add(New Manual With {.Ficheiro = c(0).Trim(), .Titulo = c(1).Trim(), .Aplicacao = If(c.Length > 2, c(2).Trim(), ""),
                      .Keywords = Lista(If(c.Length > 3, c(3), "")), .CustomKeywords = Lista(If(c.Length > 4, c(4), ""))})
            Next
            Return r
        End Function

        ''' <summary>Writes the manuals to the list file, heading first.</summary>
        Public Shared Sub Gravar(csvPath As String, manuais As IEnumerable(Of Manual))
            Dim linhas As New List(Of String) From {"Ficheiro;Titulo;Aplicacao;Keywords;CustomKeywords"}
            linhas.AddRange(manuais.Select(Function(m) String.Join(";", {m.Ficheiro, m.Titulo, m.Aplicacao, String.Join(",", m.Keywords), String.Join(",", m.CustomKeywords)}.Select(Function(x) If(x, "").Replace(";", ",")))))
            File.WriteAllLines(csvPath, linhas, Encoding.UTF8)
        End Sub

        Private Shared Function Lista(s As String) As List(Of String)
            Return s.Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Trim()).Where(Function(x) x <> "").Distinct().ToList()
        End Function
    End Class

End Namespace
