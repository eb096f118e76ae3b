' Shows one questionnaire question as a row of checkbox-with-text controls and turns the checked
' ones back into answers. PopulateForm must run first. It stores the question and the earlier
' answers, grows the header for a wrapped legend, and adds one child control per answer option in
' Ordem order, tagging each with its option ID. Resposta, RespostaInvalida and TotalRespostas read
' checked state straight from those child controls, so they reflect the screen rather than the
' stored Valor list.
Imports InovarDal.QuestionariosCommonObjects

Public Class QFlowCheckBox_Horiz
    Implements IEuSouUmaPergunta


    ''' <summary>
    ''' Stays False while PopulateForm builds the controls, so cbxlDados_ItemCheck raises no events
    ''' during setup.
    ''' </summary>
    Dim filled As Boolean = False
    Dim p As QPergunta

    Public Event SelecionouCoisa(l As List(Of QResposta))
    Public Event EscolheuOpcao(temOps As Boolean)

    Public Valor As New List(Of QResposta)

    Public Sub PopulateForm(p As QPergunta, valor As List(Of QResposta), Optional horizontalLayout As Boolean = False)


        filled = False
        Me.p = p
        Me.Valor = valor

        Me.lblLegenda.Text = p.FormatTextoObrigatorio

        Dim sizeLegenda As System.Drawing.Size = System.Windows.Forms.TextRenderer.MeasureText(Me.lblLegenda.Text, Me.lblLegenda.Font)
        Dim largura As Integer = sizeLegenda.Width
        ' Extra legend lines are wrap lines plus explicit breaks. For a 900px legend in a 400px
        ' control, Ceiling(2.25)-1 gives 2. Taking the Max of the LF and CR counts makes one CRLF
        ' count once, not twice.
        Dim numeroQuebra = p.Texto.Count(Function(x) x = Chr(10))
        Dim numeroQuebra2 = p.Texto.Count(Function(x) x = Chr(13))
        Dim width = Me.Width
        Dim numeroLinhas = Math.Ceiling(largura / width) - 1 + Math.Max(numeroQuebra, numeroQuebra2)

        If numeroLinhas > 0 Then
            ' Each extra line adds 18 pixels, so 3 lines add 54 to both the header panel and the
            ' control.
            Dim newsize As Double = numeroLinhas * 18
            Me.pnlTop.Height += newsize
            Me.Height += newsize
        End If

        Dim larguraTotal As Double = 0

        For Each op In p.OpcoesDeResposta.OrderBy(Function(x) x.Ordem)
            Dim i As New QCheckBoxWithTextBox
            ' Find returns Nothing for an option with no earlier answer.
            i.PopulateForm(op, valor.Find(Function(x) x.ID = op.ID))

            ' The option ID kept in Tag is read back later as QResposta.ID.
            i.Tag = op.ID
            Me.PAContent.Controls.Add(i)

            larguraTotal += i.Width
        Next

        ' If the options total 1200px in a 400px control, the factor is 3 and the content height
        ' triples. At 1 or less the height is left unchanged.
        Dim roundFactor = larguraTotal / Me.Width

        Me.PAContent.Height = If(roundFactor > 1, Me.PAContent.Height * roundFactor, Me.PAContent.Height)
        ' Resets the control height from the content and legend heights, replacing the height set
        ' for the header above.
        Me.Height = Me.PAContent.Height + Me.lblLegenda.Bounds.Size.Height
        filled = True
    End Sub

    Public Function Resposta() As QPerguntaComRespostas Implements IEuSouUmaPergunta.Resposta
        Dim res As New List(Of QResposta)
        For Each c In Me.PAContent.Controls
            If TypeOf c Is QCheckBoxWithTextBox Then
                Dim cc As QCheckBoxWithTextBox = c
                If cc.cbxValor.Checked Then
                    ' Only this answer list carries the free text from txtExtra.
                    res.Add(New QResposta With {
                            .ID = cc.Tag.ToString(),
                            .ValorText = cc.cbxValor.Text,
                            .ValorTextoLivre = cc.txtExtra.Text
                        })
                End If
            End If
        Next

        Return New QPerguntaComRespostas With {
                .Pergunta = p,
                .Respostas = res
            }
    End Function

    Public Function RespostaInvalida() As Boolean Implements IEuSouUmaPergunta.RespostaInvalida
        Dim qtd As Integer = 0
        For Each c In Me.PAContent.Controls
            If TypeOf c Is QCheckBoxWithTextBox Then
                Dim cc As QCheckBoxWithTextBox = c
                If cc.cbxValor.Checked Then
                    qtd += 1

                End If
            End If
        Next

        ' The answer is invalid only when it is required and no box is checked.
        Return p.RespostaObrigatoria AndAlso qtd = 0

    End Function

    Public Function Pergunta() As String Implements IEuSouUmaPergunta.Pergunta
        Return p.Texto
    End Function


    ''' <summary>
    ''' Rebuilds the checked list without free text. EscolheuOpcao reports whether at least one
    ''' option is checked.
    ''' </summary>
    Private Sub cbxlDados_ItemCheck(sender As Object, e As EventArgs)

        If filled Then
            Dim l As New List(Of QResposta)
            For Each c In Me.PAContent.Controls
                If TypeOf c Is QCheckBoxWithTextBox Then
                    Dim cc As QCheckBoxWithTextBox = c
                    If cc.cbxValor.Checked Then
                        Dim r As New QResposta With {
                            .ID = cc.Tag.ToString(),
                            .ValorText = cc.cbxValor.Text
                        }
                        l.Add(r)
                    End If
                End If
            Next

            RaiseEvent SelecionouCoisa(l)
            RaiseEvent EscolheuOpcao(l.Count > 0)
        End If


    End Sub

    Public Function RespostaNula() As Boolean Implements IEuSouUmaPergunta.RespostaNula
        ' Counts as null only when no earlier answers were passed in and nothing is checked now.
        Return Me.Valor.Count = 0 AndAlso TotalRespostas() = 0
    End Function

    Public Function RegistosDistintosPorUtilizador() As Boolean Implements IEuSouUmaPergunta.RegistosDistintosPorUtilizador
        Return p.RegistosDistintosPorUtilizador
    End Function

    Public Function PodeSerRespondida() As Boolean Implements IEuSouUmaPergunta.PodeSerRespondida
        Return p.PodeSerRespondida
    End Function

    Private Function TotalRespostas() As Integer
        Dim qtd As Integer = 0
        For Each c In Me.PAContent.Controls
            If TypeOf c Is QCheckBoxWithTextBox Then
                Dim cc As QCheckBoxWithTextBox = c
                If cc.cbxValor.Checked Then
                    qtd += 1

                End If
            End If
        Next

        Return qtd
    End Function
End Class
