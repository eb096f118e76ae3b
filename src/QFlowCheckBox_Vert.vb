' Renders one questionnaire question as a stack of checkbox-plus-text rows and reads the ticked
' rows back as answers. PopulateForm must run first: it stores the question and the prior answers,
' sizes the header to fit the wrapped legend text, and builds one QCheckBoxWithTextBox per option,
' tagging each with its option ID. Resposta, RespostaInvalida, RespostaNula, TotalRespostas and
' the check handler all work by scanning PAContent for those rows and reading their checked state
' and Tag. The filled flag keeps the check handler silent while rows are being built.
Imports Gizmox.WebGUI.Forms
Imports InovarDal.QuestionariosCommonObjects


Partial Public Class QFlowCheckBox_Vert
    Inherits InovarMais.Core.Web.UserControlBase
    Implements IEuSouUmaPergunta



    ''' <summary>
    ''' False while PopulateForm is building rows, so cbxlDados_ItemCheck raises no events during
    ''' setup.
    ''' </summary>
    Private filled As Boolean = False
    Private p As QPergunta
    Public Sub PopulateForm(ByVal p As QPergunta, ByVal valor As List(Of QResposta), Optional ByVal horizontalLayout As Boolean = False)


        filled = False
        Me.p = p
        Me.Valor = valor


        Me.lblLegenda.Text = p.FormatTextoObrigatorio()
        Dim texto_width As Integer = System.Windows.Forms.TextRenderer.MeasureText(Me.lblLegenda.Text, Me.lblLegenda.Font).Width

        ' Line breaks in the raw text add lines beyond those caused by wrapping. CR and LF are
        ' counted apart and the larger count is used, so a CRLF pair counts as one line.
        Dim AveChars = p.Texto.Count(Function(x) x = ControlChars.Lf)
        Dim AveChars2 = p.Texto.Count(Function(x) x = ControlChars.Cr)


        Dim w As Integer = Me.Width
        ' Extra lines beyond the first. For example, a legend 450 px wide in a 200 px control with
        ' one CRLF gives Ceiling(2.25) - 1 + 1 = 3 lines, which adds 54 px at 18 px per line.
        Dim lines As Double = System.Math.Ceiling(texto_width / w) - 1 + System.Math.Max(AveChars, AveChars2)

        If lines > 0 Then
            Dim extra_height As Double = lines * 18
            With Me.pnlTop
                .Height = .Height + extra_height
            End With

            Me.Height += extra_height
        End If

        'esta variável serve para podemos calcular a altura total acumulada e isso nos dar a altura



        Dim totalHeight As Integer = 0


        ' With bottom docking, each new row stacks above the rows added before it. Adding rows in
        ' descending Ordem therefore puts the lowest Ordem at the top.
        For Each o As QOpcaoResposta In From x As QOpcaoResposta In p.OpcoesDeResposta Order By x.Ordem Descending

            Dim ID_OPCAO = o.ID

            Dim c As New QCheckBoxWithTextBox()
            ' Find returns Nothing when the option has no prior answer, so the row starts with no
            ' stored answer.
            c.PopulateForm(o, valor.Find(Function(x) x.ID = ID_OPCAO))

            ' The Tag holds the option ID, which the answer-building methods later read back as
            ' the QResposta ID.
            c.Tag = ID_OPCAO
            Me.PAContent.Controls.Add(c)

            If horizontalLayout Then
                ' Fill-docked rows add nothing to totalHeight, so in this layout the content panel
                ' ends up 5 px high.
                c.Dock = DockStyle.Fill
            Else
                c.Dock = DockStyle.Bottom
                totalHeight += c.Height
            End If

        Next

        Me.PAContent.Height = totalHeight + 5

        ' Replaces the height set by the legend resize above with the height of the rows plus the
        ' label.
        Me.Height = totalHeight + Me.lblLegenda.Bounds.Size.Height

        filled = True
    End Sub

    Public Function Resposta() As QPerguntaComRespostas _
    Implements IEuSouUmaPergunta.Resposta

        Dim objListaRespostas As New List(Of QResposta)

        For Each ctrl As Object In Me.PAContent.Controls
            Dim checkboxextra As QCheckBoxWithTextBox = TryCast(ctrl, QCheckBoxWithTextBox)
            If Not checkboxextra Is Nothing Then
                If checkboxextra.cbxValor.Checked Then
                    ' Only ticked rows produce an answer, and each one carries the row's free
                    ' text.
                    objListaRespostas.Add(New QResposta With {.ID = checkboxextra.Tag.ToString(), .ValorText = checkboxextra.cbxValor.Text, .ValorTextoLivre = checkboxextra.txtExtra.Text})
                End If
            End If
        Next

        Return (New QPerguntaComRespostas With {.Pergunta = Me.p, .Respostas = objListaRespostas})

    End Function


    Public Event SelecionouCoisa(ByVal l As List(Of QResposta))

    Public Function RespostaInvalida() As Boolean Implements IEuSouUmaPergunta.RespostaInvalida
        Dim tt As Integer = 0

        For Each ctrl As Object In Me.PAContent.Controls
            Dim checkboxextra As QCheckBoxWithTextBox = TryCast(ctrl, QCheckBoxWithTextBox)
            If Not checkboxextra Is Nothing Then
                If checkboxextra.cbxValor.Checked Then
                    tt += 1
                End If
            End If
        Next

        ' True only when the question is mandatory and no row is ticked.
        Return Me.p.RespostaObrigatoria AndAlso tt = 0

    End Function

    Public Function Pergunta() As String Implements IEuSouUmaPergunta.Pergunta
        Return Me.p.Texto
    End Function

    Private Sub cbxlDados_ItemCheck(ByVal sender As Object, ByVal e As EventArgs)
        If Me.filled = False Then Exit Sub

        Dim l As New List(Of QResposta)
        For Each ctrl As Object In Me.PAContent.Controls
            Dim cb As QCheckBoxWithTextBox = TryCast(ctrl, QCheckBoxWithTextBox)
            If Not cb Is Nothing AndAlso cb.cbxValor.Checked Then

                ' Unlike Resposta, these answers omit the free text.
                Dim r As New QResposta With {.ID = cb.Tag.ToString(), .ValorText = cb.cbxValor.Text}
                l.Add(r)

            End If
        Next
        RaiseEvent SelecionouCoisa(l)
        ' Reports whether at least one row is ticked.
        RaiseEvent EscolheuOpcao(l.Count > 0)

    End Sub

    Public Valor As New List(Of QResposta)
    Public Function RespostaNula() As Boolean Implements IEuSouUmaPergunta.RespostaNula
        ' True only when there were no prior answers and no row is ticked now.
        Return Me.Valor.Count = 0 AndAlso Me.TotalRespostas() = 0
    End Function

    Public Function RegistosDistintosPorUtilizador() As Boolean Implements IEuSouUmaPergunta.RegistosDistintosPorUtilizador
        Return Me.p.RegistosDistintosPorUtilizador
    End Function

    Public Function PodeSerRespondida() As Boolean Implements IEuSouUmaPergunta.PodeSerRespondida
        Return Me.p.PodeSerRespondida
    End Function

    Private Function TotalRespostas() As Integer
        Dim resultado As Integer = 0
        For Each ctrl As Object In Me.PAContent.Controls
            Dim checkboxextra As QCheckBoxWithTextBox = TryCast(ctrl, QCheckBoxWithTextBox)
            If Not checkboxextra Is Nothing Then
                If checkboxextra.cbxValor.Checked Then
                    resultado += 1
                End If
            End If
        Next
        Return resultado

    End Function

    Public Event EscolheuOpcao(ByVal temOps As Boolean)
End Class
