' The screens that the host's main menu opened and that nothing in the module opens: the manuals
' search (with its keyword manager) and the questionnaire builder. The builder's save, which the
' host gave it, keeps each questionnaire by name in table questionario, as the XML of its sections
' and questions.
Imports InovarDal.QuestionariosCommonObjects
Imports InovarMais.Core

Public Module EcrasDoMenu

    ''' <summary>The manuals search, over the list of the site's Manuais folder.</summary>
    Public Function AbrePesquisaManuais() As JPesquisaManuaisAjuda
        Dim pesquisa As New JPesquisaManuaisAjuda()
        pesquisa.PopulateForm()
        pesquisa.Show()
        Return pesquisa
    End Function

    ''' <summary>The names of the questionnaires kept.</summary>
    Public Function NomesQuestionarios() As List(Of String)
        Return SQL.Q(BdItem.Inovar, "SELECT nome FROM questionario ORDER BY nome").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("nome"))).ToList()
    End Function

    Public Function LeQuestionario(nome As String) As QQuestionario
        Dim xml = CStr(SQL.Q(BdItem.Inovar, "SELECT conteudo FROM questionario WHERE nome = @nome", SQL.Parameter("nome", nome)).Rows(0)("conteudo"))
        Using leitor As New IO.StringReader(xml)
            Return CType(New Xml.Serialization.XmlSerializer(GetType(QQuestionario)).Deserialize(leitor), QQuestionario)
        End Using
    End Function

    ''' <summary>Keeps the questionnaire under the name (the builder's save); the builder goes on with the one given.</summary>
    Public Function GravaQuestionario(nome As String, q As QQuestionario) As QQuestionario
        Using escritor As New IO.StringWriter()
            Call New Xml.Serialization.XmlSerializer(GetType(QQuestionario)).Serialize(escritor, q)
            SQL.X(BdItem.Inovar, "INSERT INTO questionario (nome, conteudo) VALUES (@nome, @conteudo) ON CONFLICT (nome) DO UPDATE SET conteudo = excluded.conteudo",
                  SQL.Parameter("nome", nome), SQL.Parameter("conteudo", escritor.ToString()))
        End Using
        Return q
    End Function

    ''' <summary>The builder's first step: the new questionnaire's name, empty or a copy of one kept; it is kept and opened in the builder.</summary>
    Public Sub NovoQuestionario()
        Dim criar As New QBuilderCriarQuestionario()
        criar.PopulateForm(NomesQuestionarios(), Sub(r) AbreQuestionario(r.Nome, GravaQuestionario(r.Nome, If(r.CopiarDe Is Nothing, New QQuestionario(), LeQuestionario(r.CopiarDe)))))
        criar.ShowDialog()
    End Sub

    ''' <summary>
    ''' The builder on the questionnaire kept under the name (or the one given), in a window of its
    ''' own; it offers the answer types that its preview shows apart (list, options, checks, text).
    ''' </summary>
    Public Function AbreQuestionario(nome As String, Optional q As QQuestionario = Nothing) As Form
        Dim janela As New Form() With {.Text = "QUESTIONÁRIO: " & nome, .Size = New Size(1020, 560)}
        Dim construtor As New QBuilderQuestionario() With {.Dock = DockStyle.Fill}
        construtor.PopulateForm(If(q, LeQuestionario(nome)), New List(Of QTipoDeResposta) From {QTipoDeResposta.SimplesEscolha, QTipoDeResposta.Radiobutton, QTipoDeResposta.Checklist, QTipoDeResposta.Unik},
                                Function(x) GravaQuestionario(nome, x), Nothing)
        janela.Controls.Add(construtor)
        janela.Show()
        Return janela
    End Function

    ''' <summary>The builder's menu: a new questionnaire, then each one kept, to open in the builder.</summary>
    Public Sub PreencheMenuQuestionarios(menu As System.Windows.Forms.ToolStripMenuItem)
        menu.DropDownItems.Clear()
        menu.DropDownItems.Add("Novo questionário...", Nothing, Sub() NovoQuestionario())
        For Each nome In NomesQuestionarios()
            menu.DropDownItems.Add(nome, Nothing, Sub() AbreQuestionario(nome))
        Next
    End Sub

End Module
