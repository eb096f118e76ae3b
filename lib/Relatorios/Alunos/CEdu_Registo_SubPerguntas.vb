' Layout family Relatorios.Alunos.CEdu_Registo_SubPerguntas: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.CEdu_Registo_SubPerguntas

    Public Class Formula

        Public Property Ordem As Integer
        Public Property Pergunta As String
        Public Property Resposta As Object
        Public Property SeccaoPergunta As String
        Public Property SeccaoQuestionario As String
    End Class

End Namespace
