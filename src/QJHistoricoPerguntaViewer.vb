' Shows the action history of one question from a response set. PopulateForm fills the combo with
' the questions of every section, sorted by order. GoToPergunta or a user selection then refills
' the grid with that question's actions, newest first. The _isLoaded flag blocks both paths until
' the combo is filled.
Imports InovarDal
Imports InovarDal.QuestionariosCommonObjects

Public Class QJHistoricoPerguntaViewer
    Inherits InovarMais.Core.Web.FormBase

    Private _isLoaded As Boolean = False
    Private _seccao As QQuestionarioRespostas
    Private _questionario As QQuestionario

    Public Sub PopulateForm(ByVal seccao As QQuestionarioRespostas, ByVal questionario As QQuestionario)
        ' Cleared first so that any selection change raised while the combo is being bound is
        ' ignored by the handler.
        _isLoaded = False
        _seccao = seccao
        _questionario = questionario

        If (_seccao IsNot Nothing AndAlso _questionario IsNot Nothing) Then
            Dim ordered = (From x In _questionario.Seccoes.SelectMany(Function(x) x.Perguntas) Order By x.Ordem Select New KeyValuePair(Of String, String)(x.ID, x.GetTextoPerguntaOuSeccao)).ToList
            Gui.FillCombo(Of KeyValuePair(Of String, String))(cmbPerguntas, ordered, "Value", "Key")
            _isLoaded = True
        End If

    End Sub

    Public Sub GoToPergunta(ByVal idPergunta As String)
        If Not _isLoaded Then Exit Sub
        ' If the question is already selected, setting SelectedValue raises no change event, so
        ' the grid is refilled directly here; otherwise the handler refills it.
        If cmbPerguntas.SelectedValue IsNot Nothing AndAlso cmbPerguntas.SelectedValue.ToString = idPergunta Then
            FillGD(idPergunta)
        Else
            cmbPerguntas.SelectedValue = idPergunta
        End If
    End Sub

    Private Sub FillGD(ByVal idPergunta As String)
        dg.Rows.Clear()

        For Each field In GetHistorico(idPergunta).OrderByDescending(Function(x) x.Data)
            dg.Rows.Add(field.Accao, field.Data.ToString("dd-MM-yyyy HH:mm:ss"), field.NomeUtilizador)
        Next
    End Sub

    Private Function GetHistorico(ByVal idPergunta As String) As IEnumerable(Of QHistoricoAccao)
        ' Joins the actions of every history entry that matches the question, so a question with
        ' no history gives an empty grid.
        Return _seccao.Historico.Where(Function(x) x.IDPergunta = idPergunta).SelectMany(Function(x) x.Accoes)
    End Function

    Private Sub cmbPerguntas_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPerguntas.SelectedIndexChanged
        If cmbPerguntas.SelectedValue IsNot Nothing AndAlso _isLoaded Then
            Dim id = cmbPerguntas.SelectedValue.ToString
            FillGD(id)
        End If
    End Sub
End Class
