' The objects of the questionnaires: questionnaires, their sections and questions, the options of
' a question and the answers given.

Namespace InovarDal.QuestionariosCommonObjects

    Public Enum QTipoDeResposta
        Informa = 0
        SimplesEscolha = 1
        MultiplaEscolha = 2
        MultiplaEscolhaComOutro = 3
        OpcaoUnica = 4
        Radiobutton = 5
        Checklist = 6
        PerguntaInfo = 7
        Unik = 8
        UnikContinuous = 9
        Informação = 10
    End Enum

    Public Enum QTipoUtilizador
        Professor = 0
        EE = 1
        Alunos_Adultos = 2
        Entidade_Externa = 3
        Psicologo = 4
    End Enum

    ''' <summary>A control that shows a question and gives back its answer.</summary>
    Public Interface IEuSouUmaPergunta
        Function Pergunta() As String
        Function Resposta() As QPerguntaComRespostas
        Function RespostaInvalida() As Boolean
        Function RespostaNula() As Boolean
        Function RegistosDistintosPorUtilizador() As Boolean
        Function PodeSerRespondida() As Boolean
    End Interface

    ''' <summary>An option of the answer to a question.</summary>
    <Serializable>
    Public Class QOpcaoResposta
        Public Sub New()
        End Sub

        Public Sub New(id As String, valor As String)
            Me.ID = id
            Me.Valor = valor
        End Sub

        Public Property ID As String
        Public Property Valor As String
        Public Property Ordem As Integer
        ''' <summary>The option takes a free text besides.</summary>
        Public Property AceitaTextoLivre As Boolean
    End Class

    <Serializable>
    Public Class QPergunta
        Public Property ID As String
        Public Property Texto As String
        ''' <summary>The name of the section that holds the question.</summary>
        Public Property Seccao As String
        Public Property Ordem As Integer
        Public Property TipoDeResposta As QTipoDeResposta
        Public Property OpcoesDeResposta As New List(Of QOpcaoResposta)
        Public Property RespostaObrigatoria As Boolean
        Public Property Ativo As Boolean = True
        Public Property Bloqueada As Boolean
        Public Property DisponivelImpressoes As Boolean
        Public Property PodeSerEditada As Boolean = True
        Public Property PodeSerRespondida As Boolean = True
        Public Property RegistosDistintosPorUtilizador As Boolean
        ''' <summary>A separator line is shown before the question.</summary>
        Public Property IncluirSeparador As Boolean
        ''' <summary>The question (ID) whose answer makes this one shown, if any.</summary>
        Public Property PerguntaDaQualDependoId As String
        ''' <summary>The answer of that question that shows this one.</summary>
        Public Property PerguntaDaQualDependoResposta As String

        ''' <summary>The text, marked with an asterisk when an answer is required.</summary>
        Public Function FormatTextoObrigatorio() As String
            Return Texto & If(RespostaObrigatoria, " *", "")
        End Function

        ''' <summary>The text, or the section's name when the question has no text.</summary>
        Public Function GetTextoPerguntaOuSeccao() As String
            Return If(String.IsNullOrWhiteSpace(Texto), Seccao, Texto)
        End Function
    End Class

    <Serializable>
    Public Class QResposta
        Public Property ID As String
        Public Property ValorText As String
        Public Property ValorTextoLivre As String
        Public Property Data As Date
        Public Property IDUtilizador As Integer
    End Class

    <Serializable>
    Public Class QPerguntaComRespostas
        Public Property Pergunta As QPergunta
        Public Property Respostas As New List(Of QResposta)
    End Class

    <Serializable>
    Public Class QSeccao
        Public Property Nome As String
        Public Property Ordem As Integer
        Public Property Perguntas As New List(Of QPergunta)
    End Class

    <Serializable>
    Public Class QQuestionario
        Public Property Seccoes As New List(Of QSeccao)

        ''' <summary>Every question of every section, by section and order.</summary>
        Public Function GetPerguntas() As List(Of QPergunta)
            Return Seccoes.OrderBy(Function(s) s.Ordem).SelectMany(Function(s) s.Perguntas.OrderBy(Function(p) p.Ordem)).ToList()
        End Function

        ''' <summary>
        ''' Adds a new question to the section it names (made when missing), at the end, or puts an
        ''' edited one in the place of the question with its ID.
        ''' </summary>
        Public Sub SetPergunta(p As QPergunta, isNew As Boolean)
            If Not isNew Then
                For Each s In Seccoes
                    Dim i = s.Perguntas.FindIndex(Function(x) x.ID = p.ID)
                    If i >= 0 Then
                        If s.Nome = p.Seccao Then
                            s.Perguntas(i) = p
                            Return
                        End If
                        s.Perguntas.RemoveAt(i)
                        Exit For
                    End If
                Next
            End If
            If String.IsNullOrEmpty(p.ID) Then p.ID = Guid.NewGuid().ToString()
            Dim seccao = Seccoes.FirstOrDefault(Function(x) x.Nome = p.Seccao)
            If seccao Is Nothing Then
                seccao = New QSeccao With {.Nome = p.Seccao, .Ordem = If(Seccoes.Any(), Seccoes.Max(Function(x) x.Ordem) + 1, 1)}
                Seccoes.Add(seccao)
            End If
            If isNew OrElse p.Ordem <= 0 Then p.Ordem = If(seccao.Perguntas.Any(), seccao.Perguntas.Max(Function(x) x.Ordem) + 1, 1)
            seccao.Perguntas.Add(p)
        End Sub

        ''' <summary>Removes the question and, when asked, the questions that depend on it.</summary>
        Public Sub RemovePergunta(p As QPergunta, removerDependentes As Boolean)
            For Each s In Seccoes
                s.Perguntas.RemoveAll(Function(x) x.ID = p.ID)
            Next
            If removerDependentes Then
                For Each d In GetPerguntas().Where(Function(x) x.PerguntaDaQualDependoId = p.ID).ToList()
                    RemovePergunta(d, True)
                Next
            End If
        End Sub

        ''' <summary>How many questions the question depends on, one through the other.</summary>
        Public Function Profundidade(p As QPergunta) As Integer
            Dim todas = GetPerguntas()
            Dim n = 0
            Dim vistas As New HashSet(Of String)
            Dim atual = p
            While atual IsNot Nothing AndAlso Not String.IsNullOrEmpty(atual.PerguntaDaQualDependoId) AndAlso vistas.Add(atual.ID)
                Dim idPai = atual.PerguntaDaQualDependoId
                atual = todas.FirstOrDefault(Function(x) x.ID = idPai)
                If atual IsNot Nothing Then n += 1
            End While
            Return n
        End Function
    End Class

    ''' <summary>An action on the answer of a question, with who did it and when.</summary>
    <Serializable>
    Public Class QHistoricoAccao
        Public Property Accao As String
        Public Property Data As Date
        Public Property NomeUtilizador As String
    End Class

    <Serializable>
    Public Class QHistoricoPergunta
        Public Property IDPergunta As String
        Public Property Accoes As New List(Of QHistoricoAccao)
    End Class

    ''' <summary>The answers given to a questionnaire (by question ID) and their history.</summary>
    <Serializable>
    Public Class QQuestionarioRespostas
        Public Property Respostas As New Dictionary(Of String, List(Of QResposta))
        Public Property Historico As New List(Of QHistoricoPergunta)
    End Class

    ''' <summary>A district, municipality and parish, kept as the text of an answer.</summary>
    <Serializable>
    Public Class NaturalidadeResidencia
        Public Property IdDistrito As Integer
        Public Property IdConcelho As Integer
        Public Property IdFreguesia As Integer
        Public Property Distrito As String
        Public Property Concelho As String
        Public Property Freguesia As String

        Public Shared Function Serialize(obj As NaturalidadeResidencia) As String
            Dim xs As New Xml.Serialization.XmlSerializer(GetType(NaturalidadeResidencia))
            Using w As New IO.StringWriter()
                xs.Serialize(w, obj)
                Return w.ToString()
            End Using
        End Function

        ''' <summary>The object that Serialize wrote, or Nothing for an empty or other text.</summary>
        Public Shared Function Deserialize(texto As String) As NaturalidadeResidencia
            If String.IsNullOrWhiteSpace(texto) Then Return Nothing
            Dim xs As New Xml.Serialization.XmlSerializer(GetType(NaturalidadeResidencia))
            Try
                Using r As New IO.StringReader(texto)
                    Return DirectCast(xs.Deserialize(r), NaturalidadeResidencia)
                End Using
            Catch ex As InvalidOperationException
                Return Nothing
            End Try
        End Function
    End Class

End Namespace
