' Shows one questionnaire question as three linked combo boxes for distrito, concelho and
' freguesia, and turns the selection into one serialized answer. PopulateForm must run first: it
' stores the question in p, which the interface members read, binds the distrito list and restores
' any saved answer. Choosing a distrito reloads the concelho list, and choosing a concelho reloads
' the freguesia list. Resposta packs the three selected ids and their display texts into one
' NaturalidadeResidencia string, and SetValues unpacks that string on load.
Imports System.Linq
Imports InovarDal
Imports InovarDal.QuestionariosCommonObjects
Imports InovarServices
Imports InovarServices.GLOBAL_

Public Class QDistritoConcelhoFreguesia
    Implements QuestionariosCommonObjects.IEuSouUmaPergunta

    Dim sUtil As New UtilService
    ''' <summary>
    ''' Nothing until PopulateForm runs, so calling Pergunta, Resposta, RespostaInvalida,
    ''' RegistosDistintosPorUtilizador or PodeSerRespondida before then dereferences Nothing.
    ''' </summary>
    Dim p As QuestionariosCommonObjects.QPergunta

    Public Sub PopulateForm(p As QPergunta, valor As List(Of QResposta))
        Me.p = p
        ' One flag controls all three combos, so the three are either all editable or all locked.
        Me.cbxDistrito.Enabled = p.PodeSerEditada
        Me.cbxConcelho.Enabled = p.PodeSerEditada
        Me.cbxFreguesia.Enabled = p.PodeSerEditada

        Me.lblDistrito.Text = String.Format("{0} - {1}", p.Texto, "distrito")
        Me.lblConcelho.Text = String.Format("{0} - {1}", p.Texto, "concelho")
        Me.lblFreguesia.Text = String.Format("{0} - {1}", p.Texto, "freguesia")

        ' The distrito list must be bound before SetValues, because SetValues selects the saved
        ' distrito by value within this list.
        Me.PreencheComboDistrito()
        Me.SetValues(valor)
    End Sub

    Private Function GetTextoResposta() As String

        ' Both the ids and the shown texts are stored, so the saved answer carries readable names,
        ' while SetValues restores the combos from the ids only.
        Dim obj As NaturalidadeResidencia
        obj = New NaturalidadeResidencia With {
          .IdDistrito = Me.cbxDistrito.SelectedValue,
          .IdConcelho = Me.cbxConcelho.SelectedValue,
          .IdFreguesia = Me.cbxFreguesia.SelectedValue,
          .Distrito = Me.cbxDistrito.Text,
          .Concelho = Me.cbxConcelho.Text,
          .Freguesia = Me.cbxFreguesia.Text
        }
        Return QuestionariosCommonObjects.NaturalidadeResidencia.Serialize(obj)
    End Function

    Private Sub SetValues(resps As List(Of QResposta))
        ' Only the first answer is read, and with no answers the combos keep their initial state.
        If (resps Is Nothing OrElse Not resps.Any()) Then Exit Sub

        Dim obj As NaturalidadeResidencia = QuestionariosCommonObjects.NaturalidadeResidencia.Deserialize(resps(0).ValorText)

        If (obj Is Nothing) Then Exit Sub

        Me.cbxDistrito.SelectedValue = obj.IdDistrito

        ' The concelho list is loaded from the value the distrito combo actually took rather than
        ' straight from the saved id, and it is loaded here so the list exists before the saved
        ' concelho is selected on the next line.
        Dim idConcelho As Integer = Utils.CInteger(Me.cbxDistrito.SelectedValue)
        PreencheComboConcelho(idConcelho, Me.cbxConcelho)
        Me.cbxConcelho.SelectedValue = obj.IdConcelho

        ' Same pattern one level down: freguesias are loaded for the concelho that was actually
        ' selected.
        Dim idFreguesia As Integer = Utils.CInteger(Me.cbxConcelho.SelectedValue)
        PreencheComboFreguesia(idFreguesia, Me.cbxFreguesia)
        Me.cbxFreguesia.SelectedValue = obj.IdFreguesia
    End Sub

    Private Sub cbxDistrito_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cbxDistrito.SelectedValueChanged
        If cbxDistrito.SkipSelectedValueChanged(Of Integer)() Then
            Exit Sub
        End If

        Dim idDistrito As Integer = Utils.CInteger(Me.cbxDistrito.SelectedValue)
        PreencheComboConcelho(idDistrito, Me.cbxConcelho)
        Me.cbxConcelho.TrySetAutoDropDownWidth()
    End Sub

    Private Sub cbxConcelho_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cbxConcelho.SelectedValueChanged
        ' Unlike the distrito handler, this handler exits only when an item is also selected, so
        ' with no concelho chosen the freguesia list is still rebuilt from the current value.
        If cbxConcelho.SkipSelectedValueChanged(Of Integer)() AndAlso Me.cbxConcelho.SelectedItem IsNot Nothing Then
            Exit Sub
        End If

        Dim idConcelho As Integer = Utils.CInteger(Me.cbxConcelho.SelectedValue)
        PreencheComboFreguesia(idConcelho, Me.cbxFreguesia)
        Me.cbxFreguesia.TrySetAutoDropDownWidth()
    End Sub

    Private Sub PreencheComboDistrito()
        Dim dt = sUtil.Get_Distritos.ToDataTable
        ' The extra row at position 0 has key 0, so choosing it gives distrito 0, which
        ' RespostaInvalida treats as no value; the concelho and freguesia lists get no such row.
        dt.InsertInNewRowAtPosition(0, 0, "Sem informação")

        Me.cbxDistrito.DataSource = dt
        Me.cbxDistrito.DisplayMember = "Value"
        Me.cbxDistrito.ValueMember = "Key"
    End Sub

    Private Sub PreencheComboConcelho(pkDistrito As Integer, ByRef cmbToFill As Gizmox.WebGUI.Forms.ComboBox)
        Dim dt = sUtil.Get_Concelhos(pkDistrito).ToDataTable

        cmbToFill.SelectedItem = Nothing
        cmbToFill.SelectedIndex = -1

        cmbToFill.DataSource = dt
        cmbToFill.DisplayMember = "Value"
        cmbToFill.ValueMember = "Key"

        cmbToFill.Tag = 0
    End Sub

    Private Sub PreencheComboFreguesia(pkConcelho As Integer, ByRef cmbToFill As Gizmox.WebGUI.Forms.ComboBox)
        Dim dt = sUtil.Get_FreguesiasNaoExtintas(pkConcelho, -1).ToDataTable

        cmbToFill.DataSource = dt
        cmbToFill.DisplayMember = "Value"
        cmbToFill.ValueMember = "Key"

        cmbToFill.Tag = 0
    End Sub

    Public Function Pergunta() As String Implements QuestionariosCommonObjects.IEuSouUmaPergunta.Pergunta
        Return p.Texto
    End Function

    Public Function Resposta() As QPerguntaComRespostas Implements QuestionariosCommonObjects.IEuSouUmaPergunta.Resposta
        Dim qpr As New QPerguntaComRespostas
        qpr.Pergunta = p
        ' Always exactly one answer, with the ID set to this control's ID and the serialized
        ' selection as ValorText.
        qpr.Respostas = {
            New QResposta With {
                                .ID = Me.ID,
                                .ValorText = GetTextoResposta()}
        }.ToList

        Return qpr
    End Function

    Public Function RespostaInvalida() As Boolean Implements QuestionariosCommonObjects.IEuSouUmaPergunta.RespostaInvalida
        ' This is invalid only when the answer is required and all three combos have no value (the
        ' district entry 0 counts as no value), so a partial choice counts as answered.
        Return p.RespostaObrigatoria AndAlso _
                Utils.CInteger(cbxDistrito.SelectedValue) = 0 AndAlso _
                cbxConcelho.SelectedValue Is Nothing AndAlso _
                cbxFreguesia.SelectedValue Is Nothing
    End Function

    Public Function RespostaNula() As Boolean Implements QuestionariosCommonObjects.IEuSouUmaPergunta.RespostaNula
        ' Fixed at False, so this question never reports a null answer, whatever is selected.
        Return False
    End Function

    Public Function RegistosDistintosPorUtilizador() As Boolean Implements QuestionariosCommonObjects.IEuSouUmaPergunta.RegistosDistintosPorUtilizador
        Return p.RegistosDistintosPorUtilizador
    End Function

    Public Function PodeSerRespondida() As Boolean Implements QuestionariosCommonObjects.IEuSouUmaPergunta.PodeSerRespondida
        Return p.PodeSerRespondida
    End Function

End Class
