' Builds a questionnaire form at runtime: each section that has active questions becomes a group
' box stacked in pnlMain, holding one answer control per active question, chosen by answer type
' and filled with the stored answers for that question. The answer controls are kept in a private
' list, so GetPerguntas2 and GetErrosPerguntasExtra can later read the answers and the invalid
' questions. PopulateForm is the entry point; it rebuilds every control and only then applies the
' read-only state. Section and form heights are summed by hand as controls are added.
Imports Gizmox.WebGUI.Forms
Imports InovarDal.QuestionariosCommonObjects
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Web

Partial Public Class QQuestionarioViewer
    Inherits UserControlBase

    ''' <summary>
    ''' When true, text answers get the expand option and read-only state is set on individual
    ''' controls instead of disabling the whole panel.
    ''' </summary>
    Public Property ShowExpandOnTextBoxes As Boolean = False
    Public Property Questionario As QQuestionario
    Public Property QuestionarioRespostas As QQuestionarioRespostas
    Public Property IsAtivo As Boolean
    ''' <summary>
    ''' Answer controls in reverse creation order, because each one is inserted at index 0; emptied
    ''' on every rebuild.
    ''' </summary>
    Private ReadOnly _controlsResposta As New List(Of Control)
    Private _historicoViewer As QJHistoricoPerguntaViewer
    Private _isReadonly As Boolean
    ''' <summary>
    ''' The properties are set before Populate, which reads them, and the enabled state is set
    ''' afterwards because Populate recreates every control.
    ''' </summary>
    Public Sub PopulateForm(questionario As QQuestionario, questionarioRespostas As QQuestionarioRespostas, Optional isreadonly As Boolean = False)
        Me.Questionario = questionario
        Me.QuestionarioRespostas = questionarioRespostas
        _isReadonly = isreadonly
        Me.Populate()
        If ShowExpandOnTextBoxes Then
            UiExtensions.EnableDisableIndividualControls(pnlMain, False, Not isreadonly, False)
        Else
            pnlMain.Enabled = Not isreadonly
        End If
    End Sub
    Private Sub Populate()
        Me.pnlMain.Controls.Clear()
        Me._controlsResposta.Clear()
        ' With no questionnaire the panel stays empty and the control's Height is left unchanged.
        If Me.Questionario Is Nothing Then Exit Sub
        With Me.Questionario
            Dim ht As Integer = 0
            ' Sections with no active question produce no group at all; the rest follow Ordem.
            For Each seccao In .Seccoes.Where(Function(x) x.Perguntas.Any(Function(p) p.Ativo)).OrderBy(Function(x) x.Ordem)
                Dim isAnyRequired = seccao.Perguntas.Any(Function(x) x.RespostaObrigatoria())
                ' The group is docked Top and brought to front, so each new section lands below
                ' the previous ones.
                Dim grp As Control = _
                    Me.AddControlSeccao((seccao.Nome))
                grp.Tag = seccao
                For Each p In seccao.Perguntas.Where(Function(x) x.Ativo).OrderBy(Function(x) x.Ordem)
                    Dim ctrlResp As Control = Me.GetControlComHistorico(p)
                    grp.Controls.Add(ctrlResp)
                    ctrlResp.BringToFront()
                    ' A continuous-type question makes its whole group fill the remaining space.
                    If p.TipoDeResposta() = QTipoDeResposta.UnikContinuous Then
                        grp.Dock = DockStyle.Fill
                    End If
                    ' Only Case Else exists, so a separator follows any question with
                    ' IncluirSeparador, whatever its type.
                    Select Case p.TipoDeResposta()
                        Case Else
                            If p.IncluirSeparador Then
                                Me.AddSeparador(grp)
                            End If
                    End Select
                    ' The group starts at 20 px; for example, questions of 40 and 60 px plus one 5
                    ' px separator give 125 px.
                    grp.Height += ctrlResp.Height()
                Next
                ' This 3 px margin grows pnlMain but is not added to ht.
                Me.AddSeparadorMargin(pnlMain)
                ht += grp.Height
            Next
            ' The form height is the sum of the group heights plus 50, so two groups of 125 px
            ' give 300.
            Me.Height = ht + 50
        End With
    End Sub
    ''' <summary>
    ''' Appends a section after the existing ones; its controls are not added to _controlsResposta,
    ''' so GetPerguntas2 ignores them, and the form's Height is not updated.
    ''' </summary>
    Public Sub AddCustomSeccao(nome As String, controls As IEnumerable(Of Control))
        Dim grp = Me.AddControlSeccao((nome))
        For Each ctrlResp In controls
            ctrlResp.Dock = DockStyle.Top
            grp.Controls.Add(ctrlResp)
            ctrlResp.BringToFront()
            grp.Height += ctrlResp.Height()
        Next
        ' Adds 10 px of padding below the last custom control.
        grp.Height += 10
 
    End Sub
    Private Function AddControlSeccao(titulo As String) As Control
        Dim grp As New GroupBox()
        grp.Text = (titulo)
        grp.CustomTemplate = "TemporarioTitulo"
        grp.Font = New Drawing.Font("Tahoma", 10, Drawing.FontStyle.Bold, GraphicsUnit.Point, 0)
        grp.Height = 20
        Me.pnlMain.Controls.Add(grp)
        grp.Dock = DockStyle.Top
        grp.BringToFront()
        Return grp
    End Function
    Private Sub AddSeparador(control As GroupBox)
        Dim separator = Me.GetSeparador(5, BorderStyle.Solid, 1)
        control.Controls.Add(separator)
        separator.Dock = DockStyle.Top
        separator.BringToFront()
        control.Height += separator.Height
    End Sub
    Private Sub AddSeparadorMargin(control As Control)
        Dim separator = Me.GetSeparador(3, BorderStyle.None, 0)
        control.Controls.Add(separator)
        separator.Dock = DockStyle.Top
        separator.BringToFront()
        control.Height += separator.Height
    End Sub
    ''' <summary>
    ''' The width of 100 does not matter once the separator is docked Top; only height and border
    ''' count.
    ''' </summary>
    Private Function GetSeparador(height As Integer, borderStyle As BorderStyle, bottomBorderWidth As Integer) As Control
        Dim separator As New Panel
        separator.BorderStyle = borderStyle
        separator.BorderWidth = New BorderWidth(0, bottomBorderWidth, 0, 0)
        separator.Size = New Size(100, height)
        Return separator
    End Function
    ''' <summary>
    ''' Tag links the control back to its question.
    ''' </summary>
    Private Function GetControlComHistorico(p As QPergunta) As Control
        Dim c As UserControl = Me.GetControl(p)
        c.Tag = p
        Me._controlsResposta.Insert(0, c)
        c.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Return c
    End Function
    ''' <summary>
    ''' Anything other than Unik, Checklist or Radiobutton, including UnikContinuous, becomes a
    ''' combo. Existing answers are looked up by question ID, with an empty list when none exist,
    ''' and QuestionarioRespostas must be set.
    ''' </summary>
    Private Function GetControl(p As QPergunta) As UserControl
        If p.TipoDeResposta = QTipoDeResposta.Unik Then
            Dim c As New QStringTextBox_Vert
            c.PopulateForm(p, QuestionarioRespostas.Respostas.Try(p.ID, New List(Of QResposta)), Me.ShowExpandOnTextBoxes)
            c.Dock = DockStyle.Top
            Return c
        ElseIf p.TipoDeResposta = QTipoDeResposta.Checklist Then
            Dim c As New QFlowCheckBox_Horiz()
            c.PopulateForm(p, QuestionarioRespostas.Respostas.Try(p.ID, New List(Of QResposta)), False)
            c.Dock = DockStyle.Top
            Return c
        ElseIf p.TipoDeResposta = QTipoDeResposta.Radiobutton Then
            Dim c As New QFlowRadioButton_Vert
            c.PopulateForm(p, QuestionarioRespostas.Respostas.Try(p.ID, New List(Of QResposta)))
            c.Dock = DockStyle.Top
            Return c
        Else
            Dim c As New QCombo_Vert()
            c.PopulateForm(p, QuestionarioRespostas.Respostas.Try(p.ID, New List(Of QResposta)))
            c.Dock = DockStyle.Top
            Return c
        End If
    End Function
    ''' <summary>
    ''' Wraps ShowHistorico as a delegate that takes a question ID.
    ''' </summary>
    Private Function GetActionShowHistorico() As Action(Of String)
        Return New Action(Of String)(AddressOf Me.ShowHistorico)
    End Function
    Private Sub ShowHistorico(idPergunta As String)
        ' The viewer is built once and populated with the data current at that moment; later calls
        ' reuse it and only navigate to the question.
        If Me._historicoViewer Is Nothing Then
            Me._historicoViewer = New QJHistoricoPerguntaViewer
            Me._historicoViewer.PopulateForm(Me.QuestionarioRespostas, Me.Questionario)
        End If
        Me._historicoViewer.GoToPergunta(idPergunta)
        Me._historicoViewer.ShowDialog()
    End Sub
    ''' <summary>
    ''' Collects answers only from question controls whose answer is valid, not null and answerable;
    ''' the result is in reverse display order.
    ''' </summary>
    Public Function GetPerguntas2() As List(Of QPerguntaComRespostas)
        Dim result As New List(Of QPerguntaComRespostas)
        For Each ctrl As Control In Me._controlsResposta
            Dim ctrlResposta = TryCast(ctrl, IEuSouUmaPergunta)
            If Not ctrlResposta Is Nothing AndAlso _
            Not ctrlResposta.RespostaInvalida AndAlso _
            Not ctrlResposta.RespostaNula AndAlso _
            ctrlResposta.PodeSerRespondida Then
                Dim retorno As QPerguntaComRespostas = ctrlResposta.Resposta
                result.Add(retorno)
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Returns the question text of each enabled control whose answer is invalid; disabled controls
    ''' are skipped, and the list is empty when everything is valid.
    ''' </summary>
    Public Function GetErrosPerguntasExtra() As List(Of String)
        Dim ret As New List(Of String)
        For Each ctrl As Control In Me._controlsResposta
            Dim ctrlResposta = TryCast(ctrl, IEuSouUmaPergunta)
            If Not ctrlResposta Is Nothing AndAlso _
            ctrl.Enabled AndAlso _
            ctrlResposta.RespostaInvalida Then
                ret.Add(ctrlResposta.Pergunta)
            End If
        Next
        Return ret
    End Function

#Region "Remove Negritos"
    ''' <summary>
    ''' Keeps each label's family and size but resets the style to Regular.
    ''' </summary>
    Public Sub RemoveBoldFromLabels()
        For Each ctrl As Control In GetControlsOfType(Me, GetType(Label))
            ctrl.Font = New Drawing.Font(ctrl.Font.FontFamily.Name, ctrl.Font.Size, Drawing.FontStyle.Regular, GraphicsUnit.Point, 0)
        Next
    End Sub
#End Region


End Class
