' Dialog form for editing one questionnaire question, held in p, along with its answer options.
' The user edits the text, section, response type and flags, and manages the options in a grid. On
' save, the fields are written back into the question and passed to OnConfirmAction before the
' form closes. Options live in opcoesResposta, and every add or delete rebuilds the grid from that
' list. Each row's Tag holds its option object, so deleting and saving work on objects rather than
' cell text. A dirty-tracking helper makes closing ask whether to save, unless CloseMe has set the
' force flag first.
Imports InovarDal
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarAlunos.EmbeddedResources
Imports Gizmox.WebGUI.Forms

Public Class QbuilderPergunta
    Inherits  InovarMais.Core.Web.FormBase

    Private p As QuestionariosCommonObjects.QPergunta
    Private isNew As Boolean
    Private seccoes As List(Of QuestionariosCommonObjects.QSeccao)
    Public TiposResposta As New List(Of QuestionariosCommonObjects.QTipoDeResposta)
    Public OnConfirmAction As Action(Of QuestionariosCommonObjects.QPergunta)

    Private opcoesResposta As List(Of QuestionariosCommonObjects.QOpcaoResposta)

    Private dirtyWarning As New WarningOnDirty

    ''' <summary>
    ''' Set only by CloseMe, so the FormClosing handler skips the save prompt when the close is
    ''' deliberate.
    ''' </summary>
    Private _forceClose As Boolean = False

    Public Sub New()
        InitializeComponent()
        AddHandler cbxTipoDeReposta.SelectedValueChanged, AddressOf cbxTipoDeReposta_SelectedValueChanged
    End Sub

    ''' <summary>
    ''' Clears the grid and adds one row per option, showing its value and a delete icon, and tags
    ''' each row with its option so a row index maps back to the object.
    ''' </summary>
    Public Sub FillGrid()
        Dim imgApagar = MyResources.GetIcon(MyResourcesIcons.icon_Apagar)
        Me.dgvOpcoes.Rows.Clear()

        For Each op In Me.opcoesResposta
            dgvOpcoes.Rows.Add(op.Valor, imgApagar)
            Me.dgvOpcoes.LastRow.Tag = op
        Next

    End Sub

    Private Sub btnGravar_Click(sender As Object, e As EventArgs) Handles btnGravar.Click

        Dim seccao = cbxSeccao.Text
        Dim pergunta = txtPergunta.Text

        Dim errorList As New List(Of String)

        ' Only the section is checked here; an empty question text is accepted.
        If seccao = "" Then errorList.Add("- O campo secção está vazio")

        If (errorList.Count > 0) Then
            MyMsg.W("Não é possivel adicionar a pergunta porque: {0}{1}".FormatWith(vbNewLine, String.Join(vbNewLine, errorList)))
            Return
        End If

        p.Texto = txtPergunta.Text
        p.Seccao = seccao
        p.RespostaObrigatoria = cbRespostaObrigatoria.Checked
        p.TipoDeResposta = cbxTipoDeReposta.SelectedValue
        p.DisponivelImpressoes = cbImpressao.Checked

        Dim listOpcoesResposta As New List(Of QuestionariosCommonObjects.QOpcaoResposta)

        ' The saved option list is built from the row Tags in grid order, so it matches what
        ' FillGrid last drew.
        For Each r As DataGridViewRow In Me.dgvOpcoes.Rows

            Dim valor = r.Cells(0).Value


            listOpcoesResposta.Add(r.Tag)
        Next

        p.OpcoesDeResposta = listOpcoesResposta

        If OnConfirmAction IsNot Nothing Then
            OnConfirmAction(p)
        End If

        CloseMe()

    End Sub

    Private Sub FillCbxTipoDeResposta()

        Dim dt = New DataTable()
        dt.SetStructure(Of QuestionariosCommonObjects.QTipoDeResposta, String)()

        For Each tipo In TiposResposta
            ' Each table row pairs the enum value, bound as the selected value, with its
            ' description, which is the text shown.
            dt.Rows.Add(tipo, tipo.GetDescription())
        Next

        Me.cbxTipoDeReposta.SetDataSource(dt, "Key", "Value")
    End Sub

    Private Sub FillCbxSeccoes()
        ' The leading empty item lets the section start blank, and the save check rejects that
        ' blank.
        Me.cbxSeccao.Items.Add("")
        For Each seccao In Me.seccoes
            Me.cbxSeccao.Items.Add(seccao.Nome)
        Next
    End Sub

    Private Sub btnAdicionaOpcao_Click(sender As Object, e As EventArgs) Handles btnAdicionaOpcao.Click
        AdicionarOpcao()
    End Sub

    Private Sub AdicionarOpcao()

        Dim opcao = Me.txtAdicionaOpcao.Text

        If (opcao = "") Then
            Return
        End If

        ' New IDs are one more than the highest numeric ID, and an ID that doesn't convert counts
        ' as 0. For example, IDs "1" and "3" give 4, and an empty list gives 1.
        Dim novoValor As Integer = 1

        If Me.opcoesResposta.Any Then
           novoValor = Me.opcoesResposta.Max(Function(x) Utils.CInteger(x.ID, 0)) + 1
        End If

        Me.opcoesResposta.Add(New QuestionariosCommonObjects.QOpcaoResposta(novoValor.ToString, opcao))
        FillGrid()

        Me.txtAdicionaOpcao.Text = ""
        Me.txtAdicionaOpcao.FocusSure()
    End Sub

    Private Sub DeleteOpcoes(ByVal index As Integer)
        ' A deletion marks the form as edited, so closing will ask whether to save.
        Me.dirtyWarning.IsInEditMode = True

        Dim opcao As QuestionariosCommonObjects.QOpcaoResposta = Me.dgvOpcoes.Rows.Item(index).Tag
        Me.opcoesResposta.Remove(opcao)
        FillGrid()
    End Sub

    Private Sub txtAdicionaOpcao_EnterKeyDown(objSender As Object, objArgs As KeyEventArgs) Handles txtAdicionaOpcao.EnterKeyDown
        AdicionarOpcao()
    End Sub

    Private Sub dgvOpcoes_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvOpcoes.CellClick
        ' A RowIndex of -1 is a header click, so it is ignored.
        If colApagar.Index = e.ColumnIndex AndAlso e.RowIndex >= 0 Then
            DeleteOpcoes(e.RowIndex)
        End If
    End Sub

    Private Sub QbuilderPergunta_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If Not _forceClose Then
            ' When edits are pending, the close is cancelled and the user chooses: yes runs the
            ' save, which closes through CloseMe, and no closes without saving.
            If dirtyWarning.IsInEditMode Then
                e.Cancel = True
                MyMsg.YN("Pretende gravar as alterações?",
                     Sub() Me.btnGravar.PerformClick(),
                     Sub() CloseMe())

            End If
        End If

    End Sub

    Private Sub CloseMe()
        ' The flag must be set before Close, or FormClosing would cancel the close and prompt
        ' again.
        _forceClose = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub QbuilderPergunta_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Registers the save button and this form's controls with the dirty-tracking helper.
        dirtyWarning.SetWarningControl(btnGravar, True)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
    End Sub
End Class
