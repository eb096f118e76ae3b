' Dialog for adding or editing one QResposta holding a text value and a date. Each PopulateForm
' overload sets the caption and the record, either the given one or a new one dated now with empty
' text for the user id, then calls Init to copy it into the controls. On OK, a non-empty value is
' written back into the record, handed to the callback, and the form closes.
Imports Gizmox.WebGUI.Forms
Imports InovarDal.QuestionariosCommonObjects
Public Class QJStringMultipleAddEdit
    Inherits InovarMais.Core.Web.FormBase

    Private _onConfirmAction As Action(Of QResposta)

    Private _resposta As QResposta

    Public Overloads Sub PopulateForm(resposta As QResposta, onConfirmAction As Action(Of QResposta))
        Me.Text = "Editar registo"

        _resposta = resposta

        Init(onConfirmAction)
    End Sub

    Public Overloads Sub PopulateForm(idUtilizador As Integer, onConfirmAction As Action(Of QResposta))
        Me.Text = "Adicionar registo"

        _resposta = New QResposta With {.Data = DateTime.Now, .ValorText = "", .IDUtilizador = idUtilizador}

        Init(onConfirmAction)
    End Sub

    Private Sub Init(onConfirmAction As Action(Of QResposta))
        _onConfirmAction = onConfirmAction

        txtValor.Text = _resposta.ValorText
        dtpData.Value = _resposta.Data
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If (String.IsNullOrEmpty(txtValor.Text)) Then
            MyMsg.W("O campo 'Registo' é obrigatório.")
            Return
        End If
        ' Without a callback, OK does nothing after validation and the form stays open.
        If _onConfirmAction IsNot Nothing Then
            ' Fields are copied back only after validation passes, so a rejected empty entry
            ' leaves _resposta unchanged.
            _resposta.ValorText = txtValor.Text
            _resposta.Data = dtpData.Value

            _onConfirmAction.Invoke(_resposta)
            Me.Close()
        End If
    End Sub
End Class
