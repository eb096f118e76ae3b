' A dialog that adds or edits a questionnaire question and can make it depend on a chosen answer
' of another question. PopulateForm must run first: it stores the inputs, builds up to three
' stacked expandable panels, and only then turns on dirty tracking. Callbacks from the child
' controls, and the checkbox, decide which panel is open, and ManageExpand keeps exactly one
' expanded. btnGravar_Click validates the input, writes it into the given QPergunta, passes that
' object to OnConfirmAction and closes. FormClosing offers to save unsaved edits unless CloseMe
' has set _forceClose.
Imports InovarDal.QuestionariosCommonObjects
Imports InovarMais.Core.Extensions
Imports Gizmox.WebGUI.Forms

Public Class QbuilderPerguntaDependente
#Region "Variaveis"
    ''' <summary>
    ''' The caller's question object, which the save writes into directly. The caller sees the new
    ''' values through this same reference as well as through OnConfirmAction.
    ''' </summary>
    Private p As QPergunta
    Private isNew As Boolean
    Private seccoes As List(Of QSeccao)
    Public TiposResposta As New List(Of QTipoDeResposta)
    Public OnConfirmAction As Action(Of QPergunta)
    Private opcoesResposta As List(Of QOpcaoResposta)
    Private myQuestionario As QQuestionario
    Private dirtyWarning As WarningOnDirty = New WarningOnDirty()
    ''' <summary>
    ''' Set by CloseMe so that its own Close call gets past the unsaved-changes prompt in
    ''' FormClosing.
    ''' </summary>
    Private _forceClose As Boolean = False
    Private temRespostas As Boolean
    Private comImpressoes As Boolean
    Private pnlPerguntaDependente As ExpandablePanel
    Private pnlRespostaDependente As ExpandablePanel
    Private pnlPergunta As ExpandablePanel
    Private ctrlPerguntaDependente As QbuilderPerguntaDependentePergunta
    Private ctrlRespostaDependente As QbuilderPerguntaDependenteResposta
    Private ctrlPergunta As QbuilderPerguntaDependentePerguntaOpcaoResposta
    ''' <summary>
    ''' When False, only the question panel is built, so pnlPerguntaDependente and
    ''' pnlRespostaDependente stay Nothing.
    ''' </summary>
    Private comPerguntasDependentes As Boolean = False

#End Region


    Public Sub PopulateForm(seccoes As List(Of QSeccao), p As QPergunta, tiposRespostas As List(Of QTipoDeResposta), _
                            onConfirmAction As Action(Of QPergunta), _
                            isNew As Boolean, temRespostas As Boolean, comImpressoes As Boolean, _
                            questionario As QQuestionario, ByVal comPerguntasDependentes As Boolean)
        Me.isNew = isNew
        Me.Text = If(isNew, "ADICIONAR PERGUNTA", "EDITAR PERGUNTA")
        lblTemRespostas.Visible = temRespostas
        Me.OnConfirmAction = onConfirmAction
        TiposResposta = tiposRespostas
        Me.seccoes = seccoes
        Me.p = p
        Me.opcoesResposta = p.OpcoesDeResposta.DeepClone()
        myQuestionario = questionario

        Me.temRespostas = temRespostas
        Me.comImpressoes = comImpressoes
        Me.comPerguntasDependentes = comPerguntasDependentes

        ' Warnings are off while the form is filled in code, so these changes don't count as user
        ' edits. They are switched back on after the panels are set up.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()
        ckbPerguntaDependente.Checked = False
        AddControls()

        If (Me.comPerguntasDependentes AndAlso Not String.IsNullOrEmpty(p.PerguntaDaQualDependoId)) Then
            ckbPerguntaDependente.Checked = True
            ckbPerguntaDependente.Enabled = False
            ctrlRespostaDependente.SetRespostas(p.PerguntaDaQualDependoId)
        End If

        ManageExpand(pnlPergunta)
        dirtyWarning.SetWarningsToEnableTo(True)
    End Sub

    ''' <summary>
    ''' Each panel is docked Top and brought to front in the order it is created. In dependent mode
    ''' both dependency panels start disabled until the checkbox is ticked.
    ''' </summary>
    Private Sub AddControls()
        pnlContent.Controls.Clear()
        If (comPerguntasDependentes) Then
            AddQbuilderPerguntaDependentePergunta()
            AddQbuilderPerguntaDependenteResposta()
            AddQbuilderPerguntaDependentePerguntaOpcaoResposta()
            pnlPerguntaDependente.Enabled = False
            pnlRespostaDependente.Enabled = False
        Else
            AddQbuilderPerguntaDependentePerguntaOpcaoResposta()
            pnlTop.Visible = False
            ' With no dependency section, the top bar is hidden and the form shrinks to the
            ' question panel plus the bottom bar.
            Me.Height = pnlPergunta.Height + pnlBottom.Height
        End If
    End Sub

    Private Sub AddQbuilderPerguntaDependentePergunta()
        ctrlPerguntaDependente = New QbuilderPerguntaDependentePergunta()
        ctrlPerguntaDependente.PopulateForm(p, myQuestionario, Sub(x) OnClickPergunta(x))
        Dim title As String = ctrlPerguntaDependente.GetText()
        pnlPerguntaDependente = CreatePanel(title, ctrlPerguntaDependente)
    End Sub

    Private Sub AddQbuilderPerguntaDependenteResposta()
        ctrlRespostaDependente = New QbuilderPerguntaDependenteResposta()
        ctrlRespostaDependente.PopulateForm(p, myQuestionario, Sub(x) OnClickResposta(x))
        pnlRespostaDependente = CreatePanel("Selecione uma resposta", ctrlRespostaDependente)
    End Sub

    Private Sub AddQbuilderPerguntaDependentePerguntaOpcaoResposta()
        ctrlPergunta = New QbuilderPerguntaDependentePerguntaOpcaoResposta()
        ctrlPergunta.PopulateForm(seccoes, p, TiposResposta, OnConfirmAction, isNew, temRespostas, comImpressoes)
        pnlPergunta = CreatePanel("Pergunta", ctrlPergunta)
    End Sub

    Private Function CreatePanel(text As String, control As Control) As ExpandablePanel
        Dim myPnl As New ExpandablePanel()
        myPnl.TITLE_SIZE = 28
        myPnl.PopulateForm(text)
        myPnl.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        pnlContent.Controls.Add(myPnl)
        myPnl.Dock = DockStyle.Top
        myPnl.BringToFront()
        myPnl.AddControl(control)
        control.BringToFront()
        Return myPnl
    End Function


    ''' <summary>
    ''' A Nothing pergunta resets both titles and clears the answer list. A real question expands
    ''' the answer panel, copies its section, and carries over its mandatory rule. If the parent
    ''' question is optional, the mandatory option is unchecked and locked. If it is mandatory, the
    ''' option is left free.
    ''' </summary>
    Private Sub OnClickPergunta(ByVal pergunta As QPergunta)
        Dim hasPergunta As Boolean = pergunta IsNot Nothing
        pnlPerguntaDependente.SetTitulo("Selecione uma pergunta")
        pnlRespostaDependente.SetTitulo("Selecione uma opção de resposta")
        ctrlRespostaDependente.SetRespostas(pergunta)

        If (hasPergunta) Then
            ManageExpand(pnlRespostaDependente)
        End If

        If (pergunta IsNot Nothing) Then
            pnlPerguntaDependente.SetTitulo(pergunta.Texto)
            ctrlPergunta.SetSeccao(pergunta.Seccao, True)
            If (pergunta.RespostaObrigatoria) Then
                ctrlPergunta.SetEnabledRespostaObrigatoria(True)
            Else
                ctrlPergunta.SetEnabledRespostaObrigatoria(False)
                ctrlPergunta.SetCheckedRespostaObrigatoria(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Item1 tells whether a real answer was picked and Item2 is its text. The tooltip shows the
    ''' text only for a real answer, and only then does focus move on to the question panel.
    ''' </summary>
    Private Sub OnClickResposta(ByVal t As Tuple(Of Boolean, String))
        pnlRespostaDependente.SetTitulo(t.Item2)
        ToolTip1.SetToolTip(pnlRespostaDependente, If(t.Item1, t.Item2, ""))
        If (t.Item1) Then
            ManageExpand(pnlPergunta)
        End If
    End Sub

    ''' <summary>
    ''' The null checks are needed because in non-dependent mode only pnlPergunta exists. The target
    ''' panel is expanded after all the others are collapsed.
    ''' </summary>
    Private Sub ManageExpand(ByVal x As ExpandablePanel)
        If (pnlPerguntaDependente IsNot Nothing) Then
            pnlPerguntaDependente.SetIsExpanded(False)
        End If
        If (pnlRespostaDependente IsNot Nothing) Then
            pnlRespostaDependente.SetIsExpanded(False)
        End If
        If (pnlPergunta IsNot Nothing) Then
            pnlPergunta.SetIsExpanded(False)
        End If
        x.SetIsExpanded(True)
    End Sub

    Private Sub btnGravar_Click(sender As Object, e As EventArgs) Handles btnGravar.Click
        Dim seccao As String = ctrlPergunta.cbxSeccao.Text
        Dim pergunta As String = ctrlPergunta.txtPergunta.Text
        Dim errors As New List(Of String)

        If (seccao = "") Then errors.Add("O campo secção está vazio.")


        ' These fields are read here and written to p only after the error check, so p is left
        ' untouched when saving is aborted.
        Dim pDependente As QPergunta = Nothing
        Dim rDependete As String = ""
        If (comPerguntasDependentes AndAlso ckbPerguntaDependente.Checked) Then
            ' The child controls store the current selections in their grids' Tag. A missing
            ' question gives Nothing and a missing answer gives an empty string, and both cases
            ' are caught below.
            pDependente = DirectCast(ctrlPerguntaDependente.DGPergunta.Tag, QPergunta)
            rDependete = CStr(ctrlRespostaDependente.DGResposta.Tag)
            If (pDependente Is Nothing) Then
                errors.Add("Não selecionou uma pergunta dependente.")
            End If

            If (rDependete = "") Then
                errors.Add("Não selecionou uma resposta dependente.")
            End If

        End If

        ' All errors are shown together, one per line. For example, with the dependency checked,
        ' an empty section and no answer chosen, the message lists two reasons and p is left
        ' unchanged.
        If (errors.Count > 0) Then
            MyMsg.W("Não é possivel adicionar a pergunta porque: {0}{1}".FormatWith(vbCrLf, String.Join(vbCrLf, errors)))
            Return
        End If

        If (comPerguntasDependentes AndAlso ckbPerguntaDependente.Checked) Then
            p.PerguntaDaQualDependoId = pDependente.ID
            p.PerguntaDaQualDependoResposta = rDependete
        End If

        p.Texto = ctrlPergunta.txtPergunta.Text
        p.Seccao = seccao
        p.RespostaObrigatoria = ctrlPergunta.cbRespostaObrigatoria.Checked
        p.TipoDeResposta = ctrlPergunta.cbxTipoDeReposta.SelectedValue
        p.DisponivelImpressoes = ctrlPergunta.cbImpressao.Checked

        ' The answer options are rebuilt from each row's Tag in grid order and replace the
        ' previous list.
        Dim oList As New List(Of QOpcaoResposta)
        For Each row As DataGridViewRow In ctrlPergunta.dgvOpcoes.Rows
            Dim txtValue = row.Cells(0).Value
            oList.Add(row.Tag)
        Next

        p.OpcoesDeResposta = oList

        If (OnConfirmAction IsNot Nothing) Then OnConfirmAction.Invoke(p)

        CloseMe()
    End Sub

    Private Sub QbuilderPergunta_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing with unsaved edits is cancelled and the user is asked to save. Yes runs the
        ' save, which closes the form only if validation passes. No discards the edits through
        ' CloseMe.
        If (Not _forceClose AndAlso dirtyWarning.IsInEditMode) Then
            e.Cancel = True
            MyMsg.YN("Pretende gravar as alterações?", AddressOf btnGravar.PerformClick, AddressOf CloseMe)
        End If
    End Sub

    Private Sub CloseMe()
        ' Must be set before Close, or FormClosing would cancel the close and ask again.
        _forceClose = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub QbuilderPergunta_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Dirty tracking is wired here, after PopulateForm has built the panels. The form itself
        ' is registered as the control to watch, with btnGravar as the warning control.
        dirtyWarning.SetWarningControl(btnGravar, True)
        dirtyWarning.SetControlsToHandlerWhenDirty({Me})
    End Sub

    ''' <summary>
    ''' Unchecking the box re-enables the mandatory option, because OnClickPergunta may have locked
    ''' it for an optional parent question.
    ''' </summary>
    Private Sub cbPerguntaDependente_CheckedChanged(sender As Object, e As EventArgs) Handles ckbPerguntaDependente.CheckedChanged
        pnlPerguntaDependente.Enabled = ckbPerguntaDependente.Checked
        pnlRespostaDependente.Enabled = ckbPerguntaDependente.Checked

        If (ckbPerguntaDependente.Checked) Then
            ManageExpand(pnlPerguntaDependente)
        Else
            ManageExpand(pnlPergunta)
            ctrlPergunta.SetEnabledRespostaObrigatoria(True)
        End If
    End Sub

End Class
