Imports System.ComponentModel
Imports InovarDal.QuestionariosCommonObjects

Namespace InovarServices.CEdu

    ''' <summary>Who referred the student to the pupil-support (CEdu) record.</summary>
    Public Enum CEdu_EncaminhadoPor
        <Description("Docente")> Docente = 0
        <Description("Direção")> Direcao = 1
    End Enum

    ''' <summary>The student of a record.</summary>
    Public Class CEdu_Aluno
        Public Property IdAluno As Integer
        Public Property Processo As Integer
        Public Property NomeAluno As String = ""
    End Class

    ''' <summary>The class of a record.</summary>
    Public Class CEdu_Turma
        Public Property IdTurma As Integer
        Public Property Nome As String = ""
    End Class

    ''' <summary>The lesson time of the occurrence.</summary>
    Public Class CEdu_TempoLectivo
        Public Property Inicio As String = ""
        Public Property Fim As String = ""

        ''' <summary>"start - end" (or the one given).</summary>
        Public ReadOnly Property Formatado As String
            Get
                Return String.Join(" - ", {Inicio, Fim}.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))
            End Get
        End Property
    End Class

    ''' <summary>A person involved in a record (teacher, guardian, psychologist...).</summary>
    Public Class CEdu_Interveniente
        Public Property Tipo As QTipoUtilizador
        Public Property Nome As String = ""
    End Class

    ''' <summary>A filled section of a record: the answers by question ID.</summary>
    Public Class CEdu_SeccaoRegisto
        Public Property Nome As String = ""
        Public Property Respostas As New Dictionary(Of String, List(Of QResposta))
    End Class

    ''' <summary>A pupil-support record: the student, the referral, the people involved and the answers to the form's questions.</summary>
    Public Class CEdu_Registo
        Public Property ID As Integer
        Public Property IDFormulario As String = ""
        Public Property NumeroRegisto As Integer
        Public Property AnoLectivo As Integer
        Public Property Data As Date
        Public Property Aluno As New CEdu_Aluno
        Public Property Turma As New CEdu_Turma
        Public Property TempoLectivo As New CEdu_TempoLectivo
        Public Property EncaminhadoPor As CEdu_EncaminhadoPor
        Public Property Disciplina As String = ""
        Public Property TipoEncaminhamentoDirecao As String = ""
        Public Property TipoEncaminhamentoDirecao_Outro As String = ""
        Public Property Intervenientes As New List(Of CEdu_Interveniente)
        Public Property Seccoes As New List(Of CEdu_SeccaoRegisto)
        Public Property SeccaoAtual As String = ""
        Public Property Encerrado As Boolean

        ''' <summary>The names of the people of the kind involved, joined ("" when none).</summary>
        Public Function GetNomeInterveniente(tipo As QTipoUtilizador) As String
            Return String.Join(", ", Intervenientes.Where(Function(i) i.Tipo = tipo).Select(Function(i) i.Nome))
        End Function
    End Class

    ''' <summary>A questionnaire of a form: its title, place and sections of questions.</summary>
    Public Class CEdu_FormularioQuestionario
        Public Property ID As Integer
        Public Property Titulo As String = ""
        Public Property Ordem As Integer
        Public Property Seccoes As New List(Of QSeccao)
    End Class

    ''' <summary>A form of the pupil-support records: its questionnaires.</summary>
    Public Class CEdu_Formulario
        Public Property ID As String = ""
        Public Property Nome As String = ""
        Public Property Questionarios As New List(Of CEdu_FormularioQuestionario)
    End Class

    ''' <summary>The forms of the records (tables cedu_formulario, cedu_formularioquestionario, cedu_pergunta).</summary>
    Public NotInheritable Class CEdu_QuestionarioService
        Private Sub New()
        End Sub

        ''' <summary>The form with its questionnaires, sections and questions (only the active questions unless comInativas); Nothing when there is none.</summary>
        Public Shared Function Load(idFormulario As String, comInativas As Boolean) As CEdu_Formulario
            Dim f = Db.Q("SELECT id, coalesce(nome, '') AS nome FROM cedu_formulario WHERE id = @f", "f", If(idFormulario, ""))
            If f.Rows.Count = 0 Then Return Nothing
            Dim form As New CEdu_Formulario With {.ID = Db.Str(f.Rows(0), "id"), .Nome = Db.Str(f.Rows(0), "nome")}
            Dim qs As New Dictionary(Of Integer, CEdu_FormularioQuestionario)
            For Each r As DataRow In Db.Q("SELECT pk_formularioquestionario, coalesce(titulo, '') AS titulo, coalesce(ordem, 0) AS ordem FROM cedu_formularioquestionario WHERE fk_formulario = @f ORDER BY ordem",
                                          "f", form.ID).Rows
                Dim q As New CEdu_FormularioQuestionario With {.ID = Db.I(r, "pk_formularioquestionario"), .Titulo = Db.Str(r, "titulo"), .Ordem = Db.I(r, "ordem")}
                qs(q.ID) = q
                form.Questionarios.Add(q)
            Next
            For Each r As DataRow In Db.Q("SELECT p.id, p.fk_formularioquestionario, coalesce(p.seccao, '') AS seccao, coalesce(p.seccaoordem, 0) AS seccaoordem, coalesce(p.ordem, 0) AS ordem, " &
                                          "coalesce(p.texto, '') AS texto, coalesce(p.tiporesposta, 0) AS tiporesposta, coalesce(p.ativo, true) AS ativo FROM cedu_pergunta p " &
                                          "JOIN cedu_formularioquestionario q ON q.pk_formularioquestionario = p.fk_formularioquestionario WHERE q.fk_formulario = @f AND (@i OR coalesce(p.ativo, true)) " &
                                          "ORDER BY seccaoordem, ordem", "f", form.ID, "i", comInativas).Rows
                Dim q = qs(Db.I(r, "fk_formularioquestionario"))
                Dim nomeSeccao = Db.Str(r, "seccao")
                Dim s = q.Seccoes.FirstOrDefault(Function(x) x.Nome = nomeSeccao)
                If s Is Nothing Then
                    s = New QSeccao With {.Nome = nomeSeccao, .Ordem = Db.I(r, "seccaoordem")}
                    q.Seccoes.Add(s)
                End If
                s.Perguntas.Add(New QPergunta With {.ID = Db.Str(r, "id"), .Texto = Db.Str(r, "texto"), .Seccao = nomeSeccao, .Ordem = Db.I(r, "ordem"),
                                                    .TipoDeResposta = CType(Db.I(r, "tiporesposta"), QTipoDeResposta), .Ativo = Db.B(r, "ativo")})
            Next
            Return form
        End Function
    End Class

    ''' <summary>The texts of the records' answers.</summary>
    Public NotInheritable Class CEdu_Service
        Private Sub New()
        End Sub

        ''' <summary>The answers of a question as text, one after the other with the separator: the value, and the free text when given ("value: text"); for an information question, the free text.</summary>
        Public Shared Function GetTextoRespostas(respostas As List(Of QResposta), tipo As QTipoDeResposta, registo As CEdu_Registo, separador As String) As String
            If respostas Is Nothing Then Return ""
            Return String.Join(separador, respostas.Select(Function(r)
                                                               Dim v = If(r.ValorText, "").Trim()
                                                               Dim livre = If(r.ValorTextoLivre, "").Trim()
                                                               If v = "" Then Return livre
                                                               If livre = "" OrElse livre = v Then Return v
                                                               Return v & ": " & livre
                                                           End Function).Where(Function(x) x <> ""))
        End Function
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class AnoLectivoService
        ''' <summary>The term of the school year the date falls in ("1.º Período" ...), by the school year's term dates (table anolectivo); "" when none.</summary>
        Public Function DaPeriodo(anoLectivo As Integer, data As Date) As String
            Dim dt = Db.Q("SELECT p1datainicio, p1datafim, p2datainicio, p2datafim, p3datainicio, p3datafim FROM anolectivo WHERE ano = @a LIMIT 1", "a", anoLectivo)
            If dt.Rows.Count = 0 Then Return ""
            For p = 1 To 3
                Dim i = Db.DN(dt.Rows(0), "p" & p & "datainicio"), f = Db.DN(dt.Rows(0), "p" & p & "datafim")
                If i.HasValue AndAlso f.HasValue AndAlso data.Date >= i.Value.Date AndAlso data.Date <= f.Value.Date Then Return p & ".º Período"
            Next
            Return ""
        End Function
    End Class

End Namespace
