Imports InovarMais.Core

Namespace Caracterizacao.Helpers

    Public NotInheritable Class Utils
        Private Sub New()
        End Sub

        ''' <summary>True when the text is a JSON array or object.</summary>
        Public Shared Function EJson(texto As String) As Boolean
            If String.IsNullOrWhiteSpace(texto) Then Return False
            Dim t = texto.Trim()
            If Not ((t.StartsWith("[") AndAlso t.EndsWith("]")) OrElse (t.StartsWith("{") AndAlso t.EndsWith("}"))) Then Return False
            Try
                Newtonsoft.Json.Linq.JToken.Parse(t)
                Return True
            Catch ex As Newtonsoft.Json.JsonReaderException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The school years of the retentions, counted: each year once, in order, with "(2x)" when it
        ''' repeats; e.g. {"2", "2", "5"} gives "2.º (2x), 5.º".
        ''' </summary>
        Public Shared Function GetStringAnosAgrupado(anos As List(Of String)) As String
            Return String.Join(", ", anos.Where(Function(a) Not String.IsNullOrWhiteSpace(a)).GroupBy(Function(a) a.Trim()).
                OrderBy(Function(g) Val(g.Key)).ThenBy(Function(g) g.Key).
                Select(Function(g) If(IsNumeric(g.Key), g.Key & ".º", g.Key) & If(g.Count() > 1, " (" & g.Count() & "x)", "")))
        End Function
    End Class

End Namespace

Namespace Caracterizacao.ViewLogic

    ''' <summary>
    ''' The characterisation answers of a group of students (by process number) to one
    ''' questionnaire of a school year and kind of teaching, read from table
    ''' caracterizacao_resposta of the characterisation database (the first connection string).
    ''' </summary>
    Public Class CaraterizacaoTurma

        Private ReadOnly _respostas As New Dictionary(Of Integer, Dictionary(Of String, String))

        Public Sub New(csDinamica As String, csPsp As String, csDl As String, csGestor As String, csSiso As String,
                       processos As List(Of Integer), anoLetivo As Integer, tipoEnsino As Helpers.TipoDeEnsino, idQuestionario As String)
            Dim dt = SQL.Q(csDinamica, "SELECT processo, propriedade, valor FROM caracterizacao_resposta WHERE id_questionario = @q AND ano_letivo = @ano AND tipo_ensino = @t AND processo = ANY(@p)",
                           SQL.Parameter("q", If(idQuestionario, "")), SQL.Parameter("ano", anoLetivo), SQL.Parameter("t", CInt(tipoEnsino)),
                           SQL.Parameter("p", If(processos, New List(Of Integer)).ToArray()))
            For Each r As DataRow In dt.Rows
                Dim p = CInt(r("processo"))
                If Not _respostas.ContainsKey(p) Then _respostas(p) = New Dictionary(Of String, String)
                _respostas(p)(CStr(r("propriedade"))) = If(IsDBNull(r("valor")), "", CStr(r("valor")))
            Next
        End Sub

        ''' <summary>The student's answers, by question property (empty when the student has none).</summary>
        Public Function GetCaraterizacaoAluno(processo As Integer) As Dictionary(Of String, String)
            Dim r As Dictionary(Of String, String) = Nothing
            If _respostas.TryGetValue(processo, r) Then Return r
            Return New Dictionary(Of String, String)
        End Function

    End Class

End Namespace
