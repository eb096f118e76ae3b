' Lets the user tick, in a grid, the one other question the current question depends on. Only
' active questions other than p itself are offered, and only those of type MultiplaEscolha,
' MultiplaEscolhaComOutro or OpcaoUnica. PopulateForm must run first: it stores p, the
' questionnaire and the callback, then fills the grid. Each row's Tag holds its QPergunta, and the
' grid's own Tag holds the ticked one. The click handler keeps at most one box ticked, updates the
' grid Tag and passes the chosen question, or Nothing, to the callback. GetText reads the grid
' Tag.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarDal.QuestionariosCommonObjects

Public Class QbuilderPerguntaDependentePergunta
    Inherits UserControlBase

    ' Don't forget to Dispose any created object!!
    Private p As QPergunta ' Pergunta
    Private myQuestionario As QQuestionario

    Private dirtyWarning As New WarningOnDirty

    Public OnCellClickAction As Action(Of QPergunta)

    ''' <summary>
    ''' The grid fill runs between disabling and re-enabling the warnings, after the warning
    ''' template is reset.
    ''' </summary>
    Public Sub PopulateForm(p As QPergunta, questionario As QQuestionario, onCellClickAction As Action(Of QPergunta))
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        Me.p = p
        Me.myQuestionario = questionario
        Me.OnCellClickAction = onCellClickAction

        PreencheDGPerguntas()

        dirtyWarning.SetWarningsToEnableTo(True)
    End Sub

    Private Sub QbuilderPergunta_Load(sender As Object, e As EventArgs) Handles Me.Load
        dirtyWarning.SetControlsToHandlerWhenDirty({Me})
    End Sub

    ''' <summary>
    ''' Returns four spaces for each level above 1: size 3 loops twice, giving 8 spaces; size 1 or
    ''' less gives an empty string.
    ''' </summary>
    Private Function GetSpacer(size As Integer) As String
        Dim ret As New List(Of String)
        For zz As Integer = 2 To size
            ret.Add("    ")
        Next
        Return String.Join("", ret)
    End Function

    Private Sub PreencheDGPerguntas()
        ' The x.ID <> p.ID test keeps the question from being offered as its own dependency.
        Dim myQPergunta As List(Of QPergunta) = myQuestionario.GetPerguntas.FindAll(
            Function(x) x.Ativo AndAlso x.ID <> p.ID AndAlso
            (x.TipoDeResposta = QTipoDeResposta.MultiplaEscolha OrElse
            x.TipoDeResposta = QTipoDeResposta.MultiplaEscolhaComOutro OrElse
            x.TipoDeResposta = QTipoDeResposta.OpcaoUnica))
        ' Rows and the grid Tag are cleared so a refill starts fresh; the Tag stays Nothing if no
        ' row matches p.PerguntaDaQualDependoId.
        Me.DGPergunta.Rows.Clear()
        Me.DGPergunta.Tag = Nothing
        Me.DGPergunta.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True

        myQPergunta.ForEach(Sub(x)
                                Dim checkMe As Boolean = x.ID = p.PerguntaDaQualDependoId
                                ' The label is indented by depth, then shows section, answer and
                                ' text joined by " » "; depth 2 gives four leading spaces.
                                Me.DGPergunta.Rows.Add(New Object() {checkMe, GetSpacer(myQuestionario.Profundidade(x)) & x.Seccao & " » " & x.PerguntaDaQualDependoResposta & " » " & x.Texto})

                                ' The click handler reads the chosen question back from this row
                                ' Tag.
                                Me.DGPergunta.LastRow.Tag = x

                                If checkMe Then
                                    '' qual a linha que é positivada e que deve ser processada no change event
                                    Me.DGPergunta.Tag = x
                                End If
                            End Sub)

        ' With WrapMode True, long labels wrap, and this call sizes the rows to fit them.
        Me.DGPergunta.AutoResizeRows()
    End Sub

    Private Sub DGPergunta_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGPergunta.CellClick
        If Me.DGPergunta.CurrentRow IsNot Nothing Then
            ' Only clicks on the tick column count; RowIndex >= 0 leaves out the header row.
            If e.ColumnIndex = Me.cbxPergunta.Index AndAlso e.RowIndex >= 0 Then
                ' Atualiza o comportamento das radiobuttons 
                Dim checkMe As Boolean = Me.DGPergunta.Rows(e.RowIndex).Cells(Me.cbxPergunta.Index).Value
                ' Unticking every other row makes the checkbox column act like radio buttons.
                For Each r As DataGridViewRow In Me.DGPergunta.Rows
                    If r.Index <> e.RowIndex Then
                        r.Cells(Me.cbxPergunta.Index).Value = False
                    End If
                Next

                ' If the clicked box is not ticked, x is Nothing, so both the grid Tag and the
                ' callback get Nothing.
                Dim x As QPergunta = If(checkMe, Me.DGPergunta.Rows(e.RowIndex).Tag, Nothing)
                '' qual a linha que é positivada e que deve ser processada no change event
                Me.DGPergunta.Tag = x

                If OnCellClickAction IsNot Nothing Then
                    OnCellClickAction.Invoke(x)
                End If
            End If
        End If
    End Sub

    Function GetText() As String
        ' Returns the placeholder text when nothing is ticked.
        Return If(Me.DGPergunta.Tag IsNot Nothing, DirectCast(Me.DGPergunta.Tag, QPergunta).Texto, "Selecione uma pergunta")
    End Function

End Class
