' Dialog that asks for a name for a new questionnaire and, optionally, an existing one to copy.
' PopulateForm must run first: it stores the existing names and the confirm callback, proposes a
' default name not already in use, and fills the combo box. On save, the chosen entry is turned
' back into a source name, the callback gets the result, and the form closes and disposes.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web

Public Class QBuilderCriarQuestionario
    Inherits FormBase

    Public Class QBuilderCriarQuestionarioResult
        Public Property Nome As String
        Public Property CopiarDe As String

    End Class

    Private Property Populated As Boolean = False
    Private Property Questionarios As List(Of String)
    Private Property PodeCriarVazio As Boolean = True
    Private Const QUESTIONARIOVAZIO As String = "Criar questionário vazio"
    Private Const COPIADE As String = "Fazer copia de "

    Public Sub New()

        ' Esta chamada é requerida pelo Windows Form Designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().

    End Sub

    Public Overloads Sub PopulateForm(questionarios As IEnumerable(Of String), onConfirmAction As System.Action(Of QBuilderCriarQuestionarioResult))
        PopulateForm(questionarios, onConfirmAction, True, "Novo questionário")
    End Sub

    Public Overloads Sub PopulateForm(questionarios As IEnumerable(Of String), onConfirmAction As System.Action(Of QBuilderCriarQuestionarioResult), ByVal podeCriarVazio As Boolean, ByVal defaultName As String)

        Me.Cursor = Cursors.WaitCursor

        Me.OnConfirmAction = onConfirmAction
        Me.PodeCriarVazio = podeCriarVazio

        Me.Questionarios = New List(Of String)(questionarios)

        Dim newName = defaultName
        Dim nomequests = GetNomeQuestionarios()

        ' If the default is taken, suffixes "(1)" to "(100)" are tried in order. For example,
        ' "Novo questionário" being taken and "Novo questionário(1)" being free yields the latter.
        If nomequests.Contains(newName) Then
            For i As Integer = 1 To 100
                Dim checkName = newName & "(" & i & ")"

                If Not nomequests.Contains(checkName) Then
                    newName = checkName
                    Exit For
                End If
            Next
        End If

        ' When all 100 variants are taken, the text box keeps its current text.
        If Not nomequests.Contains(newName) Then
            txtNome.Text = newName
        End If

        FillCbxOpcoes()

        txtNome.SelectAll()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub FillCbxOpcoes()

        Me.Populated = False

        cbxQuestionarios.Items.Clear()

        For Each nome As String In GetNomeQuestionarios()
            cbxQuestionarios.Items.Add(COPIADE & nome)
        Next

        ' The empty option goes at index 0 and is preselected; otherwise the first copy option is
        ' selected.
        If (PodeCriarVazio) Then
            cbxQuestionarios.Items.Insert(0, QUESTIONARIOVAZIO)
            cbxQuestionarios.SelectedItem = QUESTIONARIOVAZIO
        Else
            cbxQuestionarios.SelectedIndex = 0
        End If

        Me.Populated = True
    End Sub

    ''' <summary>
    ''' Duplicates are removed, so each name is listed once and checked once.
    ''' </summary>
    Private Function GetNomeQuestionarios() As List(Of String)
        Return Questionarios.Distinct().ToList
    End Function

    Public OnConfirmAction As System.Action(Of QBuilderCriarQuestionarioResult)

    Private Sub btnGravar_Click(sender As Object, e As EventArgs) Handles btnGravar.Click

        ' The prefix length is used to strip "Fazer copia de " from the selected text, leaving the
        ' source name.
        Dim index As Integer = COPIADE.Length
        Dim sel = cbxQuestionarios.SelectedItem.ToString()

        Dim result As New QBuilderCriarQuestionarioResult
        result.Nome = Me.txtNome.Text
        If (sel <> QUESTIONARIOVAZIO) Then
            result.CopiarDe = sel.Remove(0, index).Trim()
        End If

        If (OnConfirmAction IsNot Nothing) Then
            OnConfirmAction.Invoke(result)
        End If
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Closing without saving also disposes the form.
    ''' </summary>
    Private Sub QBuilderCriarQuestionario_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Dispose()
    End Sub
End Class
