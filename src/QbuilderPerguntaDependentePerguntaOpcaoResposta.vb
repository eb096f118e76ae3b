' Edits the answer options of a dependent question. The control keeps the options in
' opcoesResposta, a list that acts as the source of truth, and rebuilds the dgvOpcoes grid from it
' after every change. New options come from the text box, either by button click or by pressing
' Enter. Options are removed through the grid's delete column. Combo boxes for answer type and
' section are filled from TiposResposta and seccoes.
Imports InovarMais.Core.Extensions
Imports InovarDal.QuestionariosCommonObjects
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports Gizmox.WebGUI.Forms

Public Class QbuilderPerguntaDependentePerguntaOpcaoResposta
    Inherits InovarMais.Core.Web.UserControlBase

    Private p As QPergunta
    Private isNew As Boolean
    Private seccoes As List(Of QSeccao)
    Public TiposResposta As New List(Of QTipoDeResposta)
    Public OnConfirmAction As Action(Of QPergunta)
    Dim opcoesResposta As List(Of QOpcaoResposta)
    Private dirtyWarning As New WarningOnDirty

    Public Sub SetEnabledRespostaObrigatoria(isEnabled As Boolean)
        cbRespostaObrigatoria.Enabled = isEnabled
    End Sub
    Public Sub SetCheckedRespostaObrigatoria(isChecked As Boolean)
        cbRespostaObrigatoria.Checked = isChecked
    End Sub

    Public Sub FillGrid()
        Dim colImg As Gizmox.WebGUI.Common.Resources.AssemblyResourceHandle
        colImg = InovarAlunos.EmbeddedResources.MyResources.GetIcon(InovarAlunos.EmbeddedResources.MyResourcesIcons.Apagar16)

        ' The grid is cleared and fully rebuilt from the list. Each row's Tag holds its option
        ' object, so a clicked row maps back to its list item.
        dgvOpcoes.Rows.Clear()
        For Each opcao In opcoesResposta
            dgvOpcoes.Rows.Add(opcao.Valor, colImg)
            dgvOpcoes.LastRow.Tag = opcao
        Next

    End Sub

    Private Sub FillCbxTipoDeResposta()
        Dim dtSource As New DataTable
        With dtSource
            ' Determine table structure
            .SetStructure(Of QTipoDeResposta, String)()
            ' Add the rows
            For Each item In TiposResposta
                ' Each row pairs the enum value as Key with its description as Value. The combo
                ' box displays Value and returns Key.
                .Rows.Add(item, item.GetDescription)
            Next
        End With

        cbxTipoDeReposta.SetDataSource(dtSource, "Key", "Value")

    End Sub

    Private Sub FillCbxSeccoes()
        ' A leading empty item lets the section be left unselected.
        cbxSeccao.Items.Add("")
        For Each Seccao In seccoes
            cbxSeccao.Items.Add(Seccao.Nome)
        Next
    End Sub

    Private Sub btnAdicionaOpcao_Click(sender As Object, e As EventArgs) Handles btnAdicionaOpcao.Click
        AdicionarOpcao()
    End Sub

    Private Sub AdicionarOpcao()
        Dim OpcResp As String
        OpcResp = txtAdicionaOpcao.Text
        ' Empty text is ignored.
        If OpcResp <> "" Then
            Dim newId As Integer = 1
            If opcoesResposta.Any Then
                ' The new ID is one more than the highest numeric ID, and non-numeric IDs count as
                ' 0. For example, IDs "1", "4" and "x" give "5". An empty list starts at 1.
                newId = opcoesResposta.Max(Function(x) Utils.CInteger(x.ID, 0)) + 1
            End If
            opcoesResposta.Add(
                New QOpcaoResposta(newId.ToString, OpcResp)
            )
            FillGrid()
            txtAdicionaOpcao.Text = ""
            txtAdicionaOpcao.FocusSure
        End If
    End Sub

    Private Sub DeleteOpcoes(index As Integer)
        ' Deleting marks the control as edited so the dirty warning applies.
        dirtyWarning.IsInEditMode = True
        Dim EncapsulatedOpcao = DirectCast(dgvOpcoes.Rows(index).Tag, QOpcaoResposta)
        opcoesResposta.Remove(EncapsulatedOpcao)

        FillGrid()
    End Sub

    Private Sub txtAdicionaOpcao_EnterKeyDown(objSender As Object, objArgs As KeyEventArgs) Handles txtAdicionaOpcao.EnterKeyDown
        AdicionarOpcao()
    End Sub

    Private Sub dgvOpcoes_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvOpcoes.CellClick
        ' RowIndex -1 is the header row, so header clicks are ignored.
        If e.ColumnIndex = colApagar.Index AndAlso e.RowIndex >= 0 Then
            DeleteOpcoes(e.RowIndex)
        End If
    End Sub

    Private Sub QbuilderPergunta_Load(sender As Object, e As EventArgs) Handles Me.Load
        dirtyWarning.SetControlsToHandlerWhenDirty({Me})
    End Sub

    Private Sub cbxTipoDeReposta_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxTipoDeReposta.SelectedValueChanged
    End Sub

    Public Sub SetSeccao(nomeSeccao As String, disabled As Boolean)
        ' The section is selected by its name text, which matches the items added by
        ' FillCbxSeccoes.
        cbxSeccao.SelectedItem = nomeSeccao
        cbxSeccao.Enabled = Not disabled
    End Sub
End Class
