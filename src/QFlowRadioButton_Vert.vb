' Shows one questionnaire question as a user control with a row of radio buttons, one per answer
' option, and reports the checked options as answers. PopulateForm must run first. It stores the
' question, makes the header taller to fit the question text, adds the buttons and pre-checks
' those whose ID is in the given list. Resposta, RespostaInvalida and RespostaNula then read the
' checked state from the buttons in PAContent. They reflect the user's current choice, not the
' list passed in.
Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports InovarDal.QuestionariosCommonObjects

Public Class QFlowRadioButton_Vert
    Inherits InovarMais.Core.Web.UserControlBase
    Implements IEuSouUmaPergunta

    ''' <summary>
    ''' Stays False while PopulateForm builds and pre-checks the buttons, so the check handler
    ''' ignores changes made during setup.
    ''' </summary>
    Dim filled As Boolean = False
    Dim p As QPergunta
    Public Event SelecionouCoisa(l As List(Of QResposta))
    Public Event EscolheuOpcao(temOps As Boolean)
    Public Valor As New List(Of QResposta)
    Public Sub PopulateForm(p As QPergunta, valor As List(Of QResposta))
        Me.filled = False
        Me.p = p
        Me.Valor = valor
        Me.lblLegenda.Text = p.FormatTextoObrigatorio()

        Dim sizeSMArgSimples = System.Windows.Forms.TextRenderer.MeasureText(lblLegenda.Text, lblLegenda.Font)
        Dim nCharSz As Integer = sizeSMArgSimples.Width

        ' Line feeds and carriage returns are counted separately and the larger count is used
        ' below, so a CRLF pair adds one line, not two.
        Dim nLEsCR As Integer = (From c In p.Texto Where c = ControlChars.Lf).Count
        Dim nLEsLF As Integer = (From c In p.Texto Where c = ControlChars.Cr).Count

        Dim auxN As Integer = Me.Width
        ' Wrapped lines come from the rendered text width divided by the control width. For
        ' example, 450 px of text in a 200 px control gives Ceiling(2.25) - 1 = 2. With one
        ' explicit break that makes 3 extra lines, so 54 px is added.
        Dim nLines = (Math.Ceiling(nCharSz / auxN) - 1) + {nLEsCR, nLEsLF}.Max()
        Dim soma As Double = 0
        If nLines > 0 Then
            soma = (nLines * 18)
            pnlTop.Height += soma
            Me.Height += soma
        End If

        For Each op In p.OpcoesDeResposta
            Dim optId = op.ID
            Dim rop As New RadioButton With {
                .AutoSize = False,
                .CustomTemplate = "already_styled",
                .Text = op.Valor,
                .Tag = optId,
                .Font = New Font("Trebuchet MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte)),
                .ForeColor = Color.DarkGray,
                .CheckAlign = ContentAlignment.MiddleLeft,
                .Margin = New Padding(5, 0, 0, 0)
            }
            Dim sizeSMArg As Size = System.Windows.Forms.TextRenderer.MeasureText(rop.Text, rop.Font)
            ' AutoSize is off, so the width is set by hand: the text width plus 20 px for the
            ' check glyph.
            rop.Width = sizeSMArg.Width + 20

            Me.PAContent.Controls.Add(rop)
            ' An option is pre-checked when any entry in valor has the same ID; duplicate entries
            ' have no further effect.
            rop.Checked = If((From k In valor Where k.ID = optId).Count > 0, True, False)


        Next

        ' A blank question hides the header. Its height, including any growth added above, is
        ' removed from the control.
        If String.IsNullOrEmpty(p.Texto.Trim()) Then
            Me.pnlTop.Visible = False
            Me.Height -= Me.pnlTop.Height
        End If


        Me.filled = True

    End Sub

    ''' <summary>
    ''' Tag holds the option ID given in PopulateForm; no checked button yields an empty answer
    ''' list.
    ''' </summary>
    Public Function Resposta() As QPerguntaComRespostas Implements IEuSouUmaPergunta.Resposta
        Dim res As New List(Of QResposta)
        For Each ctrl In Me.PAContent.Controls
            Dim rop As RadioButton = TryCast(ctrl, RadioButton)
            If rop IsNot Nothing AndAlso rop.Checked Then
                res.Add(New QResposta() With {.ID = rop.Tag.ToString(), .ValorText = rop.Text})
            End If
        Next
        Return New QPerguntaComRespostas() With {.Pergunta = p, .Respostas = res}
    End Function

    Public Function RespostaInvalida() As Boolean Implements IEuSouUmaPergunta.RespostaInvalida
        Dim nRespostas As Integer = TotalRespostas()
        ' The answer is invalid only when the question is mandatory and no button is checked.
        If p.RespostaObrigatoria AndAlso (nRespostas = 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overloads Function Pergunta() As String Implements IEuSouUmaPergunta.Pergunta
        Return p.Texto
    End Function

    Private Sub cbxlDados_ItemCheck(sender As Object, e As System.EventArgs)
        ' Does nothing for events raised before PopulateForm sets filled.
        If filled Then
            Dim res = New List(Of QResposta)

            For Each c In PAContent.Controls
                Dim rbut As RadioButton = TryCast(c, RadioButton)
                If rbut IsNot Nothing AndAlso rbut.Checked Then
                    Dim aux As New QResposta() With {.ID = rbut.Tag.ToString(), .ValorText = rbut.Text}
                    res.Add(aux)
                End If
            Next

        End If
    End Sub

    Public Function RespostaNula() As Boolean Implements IEuSouUmaPergunta.RespostaNula
        Return TotalRespostas() = 0
    End Function

    Public Function RegistosDistintosPorUtilizador() As Boolean Implements IEuSouUmaPergunta.RegistosDistintosPorUtilizador
        Return p.RegistosDistintosPorUtilizador
    End Function

    Public Function PodeSerRespondida() As Boolean Implements IEuSouUmaPergunta.PodeSerRespondida
        Return p.PodeSerRespondida
    End Function

    ''' <summary>
    ''' Uses the same walk over PAContent as Resposta, counting checked radio buttons only.
    ''' </summary>
    Private Function TotalRespostas() As Integer
        Dim t As Integer = 0

        For Each ctrl In Me.PAContent.Controls
            Dim rop As RadioButton = TryCast(ctrl, RadioButton)
            If rop IsNot Nothing AndAlso rop.Checked Then
                t += 1
            End If
        Next

        Return t
    End Function

End Class
