' Shows the answer options of one chosen question in a grid and lets the user tick the single
' answer that the current question depends on. PopulateForm stores the question, the questionnaire
' and the callback but adds no rows. SetRespostas fills the grid, by ID or by QPergunta, and must
' come after PopulateForm because it reads myQuestionario and p. The click handler keeps at most
' one tick and stores the clicked value in the grid Tag. It then sends the callback a tuple of the
' tick state and either the trimmed value or a placeholder.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarDal.QuestionariosCommonObjects

Public Class QbuilderPerguntaDependenteResposta
    Inherits UserControlBase

    ' Don't forget to Dispose any created object!!
    Private p As QPergunta ' Pergunta
    Private myQuestionario As QQuestionario

    Private dirtyWarning As New WarningOnDirty

    Public OnCellClickAction As Action(Of Tuple(Of Boolean, String))

    ''' <summary>
    ''' Unlike the grid fill in the question picker, nothing runs here between disabling and
    ''' re-enabling warnings.
    ''' </summary>
    Public Sub PopulateForm(p As QPergunta, questionario As QQuestionario, onCellClickAction As Action(Of Tuple(Of Boolean, String)))
        Me.p = p
        Me.myQuestionario = questionario
        Me.OnCellClickAction = onCellClickAction

        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()
        dirtyWarning.SetWarningsToEnableTo(True)
    End Sub

    Private Sub QbuilderPergunta_Load(sender As Object, e As EventArgs) Handles Me.Load
        dirtyWarning.SetControlsToHandlerWhenDirty({Me})
    End Sub

    Private Sub DGResposta_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGResposta.CellClick
        ' The header row (-1) and the other columns are ignored.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = Me.dgvCkbOpcaoResposta.Index Then
            ' Atualiza o comportamento das radiobuttons 
            Dim checkMe As Boolean = Me.DGResposta.Rows(e.RowIndex).Cells(Me.dgvCkbOpcaoResposta.Index).Value
            For Each r As DataGridViewRow In Me.DGResposta.Rows
                If r.Index <> e.RowIndex Then
                    r.Cells(Me.dgvCkbOpcaoResposta.Index).Value = False
                End If
            Next

            ' O proprio grid têm na sua propriedade Tag a resposta selecionada
            Me.DGResposta.Tag = Me.DGResposta.Rows(e.RowIndex).Cells(Me.dgvOpcaoResposta.Index).Value

            ' The placeholder is sent with False when the click leaves the box unticked.
            Dim textToSet As String = "Selecione uma opção de resposta"

            If checkMe Then
                textToSet = CStr(Me.DGResposta.Rows(e.RowIndex).Cells(Me.dgvOpcaoResposta.Index).Value).Trim()
            End If

            If OnCellClickAction IsNot Nothing Then
                OnCellClickAction.Invoke(Tuple.Create(checkMe, textToSet))
            End If
        End If
    End Sub

    Sub SetRespostas(idPergunta As String)
        ' Find yields Nothing for an unknown ID, and the other overload then leaves the grid
        ' empty.
        Dim p As QPergunta = myQuestionario.GetPerguntas().Find(Function(x) x.ID = idPergunta)
        SetRespostas(p)
    End Sub

    Sub SetRespostas(pergunta As QPergunta)
        ' Clears the grid before any null check, so a Nothing question still empties it.
        Me.DGResposta.Clear()
        If pergunta IsNot Nothing AndAlso pergunta.OpcoesDeResposta IsNot Nothing Then
            pergunta.OpcoesDeResposta.ForEach(Sub(x)
                                                  ' The comparison uses the field p's saved answer,
                                                  ' not the pergunta argument.
                                                  Dim checkMe As Boolean = x.Valor = p.PerguntaDaQualDependoResposta
                                                  Me.DGResposta.Rows.Add(New Object() {checkMe, x.Valor})
                                                  ' Replays a click on column 0, the tick column, for
                                                  ' the row of the saved answer, so OnCellClickAction
                                                  ' runs for the stored choice.
                                                  If checkMe Then
                                                      Me.DGResposta_CellClick(Me.DGResposta, New DataGridViewCellEventArgs(0, Me.DGResposta.LastRow.Index))
                                                  End If
                                              End Sub)
        End If
    End Sub

End Class
