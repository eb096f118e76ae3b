Imports InovarMais.Core
Imports InovarMais.Core.Shared

Namespace Caracterizacao.Config

    ''' <summary>A question of a characterisation questionnaire: its category (and the category's place), its place, legend, the property its answer fills, whether it is active and whether a user created it.</summary>
    Public Class Pergunta
        ''' <summary>
        ''' Categoria groups questions in the reports; callers sort active questions by
        ''' OrdemDaCategoria and then by Ordem.
        ''' </summary>
        Public Property Categoria As String
        Public Property OrdemDaCategoria As Integer
        Public Property Ordem As Integer
        Public Property Legenda As String
        ''' <summary>
        ''' Key of the student's answer: the reports look this value up in each student's
        ''' property-to-answer dictionary.
        ''' </summary>
        Public Property Propriadade As String
        ''' <summary>
        ''' Inactive questions are still loaded, but callers keep only those with Ativo set.
        ''' </summary>
        Public Property Ativo As Boolean
        Public Property CreatedByUser As Boolean
    End Class

    ''' <summary>A characterisation questionnaire of a school year, with its questions.</summary>
    Public Class Questionario
        Public Property ID As String
        Public Property Nome As String
        Public Property AnoLetivo As Integer
        ''' <summary>
        ''' GetConfig fills this list in query order: category order, then question order.
        ''' </summary>
        Public Property Perguntas As New List(Of Pergunta)

        Public Overrides Function ToString() As String
            Return Nome
        End Function
    End Class

    ''' <summary>The questionnaires of a school year (tables caracterizacao_questionario and caracterizacao_pergunta).</summary>
    Public Class ConfigService

        ''' <summary>
        ''' The year selects the questionnaires; their questions are then found through the
        ''' questionnaire ids, not through the year.
        ''' </summary>
        Private ReadOnly _anoLetivo As Integer

        Public Sub New(anoLetivo As Integer)
            _anoLetivo = anoLetivo
        End Sub

        ''' <summary>
        ''' Two queries: first the year's questionnaires sorted by name, then the questions of all
        ''' of them at once. Each question is attached to its questionnaire through the id
        ''' dictionary.
        ''' </summary>
        Public Function GetConfig() As List(Of Questionario)
            Dim qs = SQL.Q(BdItem.Inovar, "SELECT id, nome FROM caracterizacao_questionario WHERE ano_letivo = @ano ORDER BY nome", SQL.Parameter("ano", _anoLetivo)).Rows.Cast(Of DataRow)().
                Select(Function(r) New Questionario With {.ID = CStr(r("id")), .Nome = If(IsDBNull(r("nome")), "", CStr(r("nome"))), .AnoLetivo = _anoLetivo}).ToList()
            ' With no questionnaire there are no ids to look for, so the second query is skipped
            ' and the empty list is returned.
            If qs.Count = 0 Then Return qs
            ' ToDictionary throws on a repeated key, so questionnaire ids must be unique within
            ' the year.
            Dim porId = qs.ToDictionary(Function(q) q.ID)
            For Each r As DataRow In SQL.Q(BdItem.Inovar, "SELECT id_questionario, categoria, ordem_categoria, ordem, legenda, propriedade, ativo, criada_utilizador FROM caracterizacao_pergunta " &
                                           "WHERE id_questionario = ANY(@ids) ORDER BY ordem_categoria, ordem", SQL.Parameter("ids", porId.Keys.ToArray())).Rows
                ' The ANY filter makes every row's id_questionario a key of porId. Null text
                ' columns become empty strings, while the order and flag columns must hold values
                ' for CInt and CBool.
                porId(CStr(r("id_questionario"))).Perguntas.Add(New Pergunta With {.Categoria = Texto(r("categoria")), .OrdemDaCategoria = CInt(r("ordem_categoria")), .Ordem = CInt(r("ordem")),
                    .Legenda = Texto(r("legenda")), .Propriadade = Texto(r("propriedade")), .Ativo = CBool(r("ativo")), .CreatedByUser = CBool(r("criada_utilizador"))})
            Next
            Return qs
        End Function

        ''' <summary>
        ''' Maps a database null to an empty string, so a loaded question's text properties are
        ''' never Nothing.
        ''' </summary>
        Friend Shared Function Texto(o As Object) As String
            Return If(IsDBNull(o), "", CStr(o))
        End Function

    End Class

End Namespace
