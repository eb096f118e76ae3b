' Presents a question as a drop-down of answer options and reports the chosen option through the
' question interface. PopulateForm must run first: it stores the question, enlarges the control
' for long or multi-line text, binds the options and selects the saved answer. The other interface
' methods read that stored question and the combo's selected value. A selection change shows the
' extra text box when the chosen option accepts free text.
Imports InovarDal.QuestionariosCommonObjects
Imports InovarMais.Core.Web

Public Class QCombo_Vert
    Inherits UserControlBase
    Implements IEuSouUmaPergunta

    Private p As QPergunta
    Private valor As InovarDal.QuestionariosCommonObjects.QResposta

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Sub PopulateForm(p As QPergunta, valor As List(Of QResposta))
        Me.p = p

        lblLegenda.Text = p.FormatTextoObrigatorio()

        Dim textSize As Integer = System.Windows.Forms.TextRenderer.MeasureText(lblLegenda.Text, lblLegenda.Font).Width

        Dim enters As Integer = p.Texto.Count(Function(x) x = vbLf)
        Dim enters2 As Integer = p.Texto.Count(Function(x) x = vbCr)

        Dim largura As Integer = Me.Width

        ' Extra lines: e.g. text 450 wide in a width of 200 gives ceiling 3, minus 1 is 2, plus
        ' the larger count of line feeds or carriage returns; each extra line adds 18 pixels.
        Dim altura As Double = Math.Ceiling(textSize / largura) - 1 + Math.Max(enters, enters2)

        If altura > 0 Then
            Dim novaAltura As Double = altura * 18

            pnlTop.Height += novaAltura

            Me.Height += novaAltura
        End If

        FillComboBox(p.OpcoesDeResposta)

        Dim SelectedValue As String = ""
        ' Only the first saved answer is used; with none, an empty value is selected.
        If valor.Count > 0 Then
            SelectedValue = valor.First.ID
            Me.valor = valor.First
        End If

        cbxDados.SelectedValue = SelectedValue

        txtExtra.Visible = False
        ' Attached after the initial selection, so loading keeps the text box hidden.
        AddHandler cbxDados.SelectedIndexChanged, AddressOf comboBoxSelectedChanged

    End Sub

    Private Sub FillComboBox(opcoes As List(Of QOpcaoResposta))

        cbxDados.DataSource = opcoes
        cbxDados.ValueMember = "ID"
        cbxDados.DisplayMember = "Valor"

    End Sub

    Public Function Resposta() As QPerguntaComRespostas Implements IEuSouUmaPergunta.Resposta

        ' Without a selection, one answer with ID "0" and empty text is returned.
        Dim rID = "0"
        Dim rTxt = ""

        If cbxDados.SelectedValue IsNot Nothing AndAlso Not String.IsNullOrEmpty(cbxDados.SelectedValue.ToString) Then
            rID = cbxDados.SelectedValue.ToString
            rTxt = cbxDados.GetItemText(cbxDados.SelectedItem)
        End If

        Return New QPerguntaComRespostas() With {.Pergunta = p, .Respostas = {New QResposta() With {.ID = rID, .ValorText = rTxt}}.ToList}

    End Function

    Public Function RespostaInvalida() As Boolean Implements IEuSouUmaPergunta.RespostaInvalida

        ' A missing or empty selection is invalid only for a mandatory question; AndAlso and
        ' OrElse keep ToString from running on Nothing.
        Return (p.RespostaObrigatoria AndAlso cbxDados.SelectedValue Is Nothing) _
            OrElse (p.RespostaObrigatoria AndAlso cbxDados.SelectedValue.ToString = "")

    End Function

    Public Function Pergunta() As String Implements IEuSouUmaPergunta.Pergunta

        Return p.Texto

    End Function

    Public Function RespostaNula() As Boolean Implements IEuSouUmaPergunta.RespostaNula

        Return cbxDados.SelectedValue Is Nothing OrElse String.IsNullOrEmpty(cbxDados.SelectedValue.ToString)

    End Function

    Public Function RegistosDistintosPorUtilizador() As Boolean Implements IEuSouUmaPergunta.RegistosDistintosPorUtilizador

        Return p.RegistosDistintosPorUtilizador

    End Function

    Public Function PodeSerRespondida() As Boolean Implements IEuSouUmaPergunta.PodeSerRespondida

        Return p.PodeSerRespondida

    End Function

    Private Sub comboBoxSelectedChanged(sender As Object, e As EventArgs)

        ' Items are QOpcaoResposta objects, because FillComboBox binds that list.
        Dim selectedObj As QOpcaoResposta = CType(cbxDados.SelectedItem, QOpcaoResposta)

        txtExtra.Visible = selectedObj.AceitaTextoLivre

    End Sub
End Class
