' Edits an information-type question in a dialog. PopulateForm must run first: it loads section
' names into the combo box and shows the question's text. The save button then checks both fields,
' writes them into that same question object, hands it to OnConfirmAction and closes the form.
Imports InovarDal
Imports InovarDal.QuestionariosCommonObjects

Public Class QBuilderPerguntaInfo
    Inherits InovarMais.Core.Web.FormBase


    Private p As QPergunta
    Private _isNew As Boolean

    Private seccoes As List(Of QSeccao)

    Public OnConfirmAction As Action(Of QPergunta)

    Private cbxPreenchida As Boolean = False
    Private dirtyWarning As New WarningOnDirty

    Sub PopulateForm(ByVal seccoes As List(Of QSeccao), ByVal p As QPergunta, ByVal isNew As Boolean)
        _isNew = isNew
        Me.Text = If(isNew, "ADICIONAR INFORMAÇÃO", "EDITAR INFORMAÇÃO")
        cbxPreenchida = False
        Me.seccoes = seccoes
        Me.p = p
        ' Warnings stay off while fields are filled from code and come back on afterwards, so
        ' loading values doesn't mark the form dirty.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()
        FillCbxSeccoes()
        cbxSeccao.SelectedItem = p.Seccao
        txt.Text = p.Texto
        ' A question that can't be edited disables the whole form, save button included.
        Me.Enabled = p.PodeSerEditada
        dirtyWarning.SetWarningsToEnableTo(True)
        cbxPreenchida = True
    End Sub

    Private Sub btnGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGravar.Click

        Dim s As String = cbxSeccao.Text
        Dim texto As String = txt.Text

        'validar campos obrigatórios
        Dim errors As New List(Of String)
        ' The blank first entry from FillCbxSeccoes shows up here as an empty section and is
        ' rejected.
        If s = "" Then
            errors.Add("O campo secção esta vazio.")
        End If
        If texto = "" Then
            errors.Add("O campo texto esta vazio.")
        End If
        If errors.Count > 0 Then
            MyMsg.W(String.Join(Environment.NewLine, errors))
            Exit Sub
        End If


        ' The question is changed in place, so the caller's object already holds these values when
        ' OnConfirmAction runs.
        p.Texto = txt.Text
        p.Ordem = 0
        p.Seccao = s
        p.TipoDeResposta = QTipoDeResposta.Informação
        p.Ativo = True

        If OnConfirmAction IsNot Nothing Then
            OnConfirmAction(p)
        End If

        MyBase.Close()
        MyBase.Dispose()
    End Sub

    Private Sub FillCbxSeccoes()
        cbxSeccao.Items.Add("")
        For Each s As QSeccao In seccoes
            cbxSeccao.Items.Add(s.Nome)
        Next
    End Sub

End Class
