' Shows one free-text question with its caption above the answer box. PopulateForm must run first:
' it stores the question in p, grows or hides the caption panel to fit the text, loads any saved
' answer into both valor and txtValor, and can add a popup wrapper to the box. The
' IEuSouUmaPergunta members then read p and txtValor to build the answer, to check a required
' answer, and to say whether the answer is empty. p.Texto must not be Nothing, because several
' members call methods on it.
Imports Questionarios
Imports InovarDestaques
Imports InovarDal.Common
Imports System.Web
Imports InovarDal.BaseDados
Imports InovarDal.DAL
Imports InovarDal.Base
Imports InovarDal.Administracao
Imports InovarDal.Seccao
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports InovarDal.QuestionariosCommonObjects

Public Class QStringTextBox_Vert
    Implements IEuSouUmaPergunta

    ''' <summary>
    ''' Set by PopulateForm. Every interface member reads it, so none of them can run before
    ''' PopulateForm.
    ''' </summary>
    Dim p As QPergunta
    ''' <summary>
    ''' Holds the answer loaded at populate time. It stays an empty string when no answer was passed
    ''' in, so RespostaNula can compare the box against it.
    ''' </summary>
    Dim valor As String = String.Empty

    Public Sub PopulateForm(p As QPergunta, ByVal valor As List(Of QResposta), ByVal showExpandOnTextBox As Boolean)
        Me.p = p
        lblLegenda.Text = p.FormatTextoObrigatorio
        ' Width in pixels of the whole caption drawn on one line in the label's font. It is later
        ' divided by the control width to estimate how many lines the text wraps to.
        Dim size As Integer = System.Windows.Forms.TextRenderer.MeasureText(lblLegenda.Text, lblLegenda.Font).Width

        Dim qtLinhasJaLegendadas As Integer
        ' Line feeds and carriage returns are counted apart and the larger count is used. A CR+LF
        ' pair therefore adds one line, not two.
        qtLinhasJaLegendadas = p.Texto.Count(Function(x) x = vbLf)

        Dim qtLinhasJaLegendadas_R As Integer
        qtLinhasJaLegendadas_R = p.Texto.Count(Function(x) x = vbCr)

        Dim largura_coluna_pai As Integer = Me.Width
        Dim qtLinhasQueOcupa As Double
        ' Extra lines beyond the first: wrapped lines minus one, plus the explicit breaks.
        ' Example: size 500 and width 200 give Ceiling(2.5) = 3, minus 1 = 2; with one line break
        ' this gives 3.
        qtLinhasQueOcupa = (Math.Ceiling(size / largura_coluna_pai) - 1) + Math.Max(qtLinhasJaLegendadas, qtLinhasJaLegendadas_R)

        ' Growth only happens when the caption needs more than one line. Each extra line adds 18
        ' pixels to both the panel and the control, so 3 extra lines add 54.
        If qtLinhasQueOcupa > 0 Then
            Dim qtPixeisOcupadosPelaAreaDoLabel As Double = qtLinhasQueOcupa * 18
            pnlTop.Height += qtPixeisOcupadosPelaAreaDoLabel
            Me.Height += qtPixeisOcupadosPelaAreaDoLabel
        End If

        ' Only the first answer in the list is used. A Nothing text becomes an empty string so
        ' later Trim calls do not fail.
        If valor.Count > 0 Then
            Me.valor = valor.First().ValorText
            If Me.valor Is Nothing Then Me.valor = ""
        End If
        txtValor.Text = Me.valor

        ' A blank question text hides the caption panel. The control then shrinks by the panel's
        ' current height, which includes any growth added above.
        If String.IsNullOrEmpty(p.Texto.Trim) Then
            pnlTop.Visible = False
            Me.Height -= pnlTop.Height
        End If

        ' The popup is titled with the question or section text taken from p.
        If showExpandOnTextBox Then
            Dim textoPeguntOuSeccao As String = p.GetTextoPerguntaOuSeccao
            TextBoxWithPopup.CreateWrapper(txtValor, Nothing, textoPeguntOuSeccao)
        End If

    End Sub

    ''' <summary>
    ''' Builds the answer as a single QResposta whose ID is the question's ID. Its text is the box
    ''' content as typed, without trimming.
    ''' </summary>
    Public Function Resposta() As QPerguntaComRespostas Implements IEuSouUmaPergunta.Resposta

        Dim pRes As New QPerguntaComRespostas
        pRes.Pergunta = p

        pRes.Respostas = New List(Of QResposta)
        pRes.Respostas.Add(New QResposta With {.ID = p.ID, .ValorText = txtValor.Text})
        Return pRes

    End Function

    ''' <summary>
    ''' An answer is only invalid when the question is required and the box holds nothing but
    ''' whitespace.
    ''' </summary>
    Public Function RespostaInvalida() As Boolean Implements IEuSouUmaPergunta.RespostaInvalida
        Return p.RespostaObrigatoria AndAlso txtValor.Text.Trim = ""
    End Function

    Public Function Pergunta() As String Implements IEuSouUmaPergunta.Pergunta
        Return p.Texto
    End Function


    ''' <summary>
    ''' True only when both the current box and the answer loaded at populate time are blank.
    ''' Clearing a previously saved answer therefore does not count as a null answer.
    ''' </summary>
    Public Function RespostaNula() As Boolean Implements IEuSouUmaPergunta.RespostaNula
        Return String.IsNullOrEmpty(txtValor.Text.Trim) AndAlso (valor Is Nothing OrElse String.IsNullOrEmpty(valor.Trim()))
    End Function

    ''' <summary>
    ''' Passes the question's own setting through without change.
    ''' </summary>
    Public Function RegistosDistintosPorUtilizador() As Boolean Implements IEuSouUmaPergunta.RegistosDistintosPorUtilizador
        Return p.RegistosDistintosPorUtilizador
    End Function

    Public Function PodeSerRespondida() As Boolean Implements IEuSouUmaPergunta.PodeSerRespondida
        Return p.PodeSerRespondida
    End Function

End Class
