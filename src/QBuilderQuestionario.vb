' A WebGUI user control that edits a questionnaire's questions in a list grouped by section.
' PopulateForm must run first: it stores the questionnaire, the save and has-answers callbacks and
' display flags, then builds the list. Dialogs, context-menu moves, drag-and-drop and the row
' checkboxes all change the QQuestionario in place and then call Save. Save hands the
' questionnaire to the onSave callback and keeps the returned object as q. Most of these paths
' then rebuild the list, so rows always reflect the saved questionnaire. SetConfP optionally
' limits adding and editing through the Gravar flag.
Imports Gizmox.WebGUI.Forms
Imports InovarDal.QuestionariosCommonObjects
Imports InovarMais.Core.Web.Extensions.UI.ListViews
Imports InovarMais.Core.Web
Imports InovarDal
Imports InovarServices.AcessoMenusAlunos

Public Class QBuilderQuestionario
    Inherits UserControlBase

    ''' <summary>
    ''' Asked whether a question already has answers; when Nothing, CheckIfPerguntaTemRespostas
    ''' treats every question as having none.
    ''' </summary>
    Dim CheckPerguntaTemRespostasAction As Func(Of QPergunta, Boolean)
    ''' <summary>
    ''' Save passes q to this callback and replaces q with its result, so later edits act on the
    ''' returned instance.
    ''' </summary>
    Dim OnSaveAction As Func(Of QQuestionario, QQuestionario)
    ''' <summary>
    ''' Questionnaire being edited; when Nothing, the list is empty and adding or previewing does
    ''' nothing.
    ''' </summary>
    Dim q As QQuestionario
    Dim TiposRespostas As List(Of QTipoDeResposta)
    ''' <summary>
    ''' Forwarded to the question dialog; it also decides whether the print column is shown.
    ''' </summary>
    Dim _comImpressao As Boolean
    Dim _comPerguntasDependentes As Boolean = False
    ''' <summary>
    ''' Run by btnConfig, which is hidden when this is Nothing.
    ''' </summary>
    Dim _configQuestionarioAction As System.Action = Nothing

    ''' <summary>
    ''' While Nothing, double-click editing is allowed; once set, its Gravar flag controls editing
    ''' and the add button.
    ''' </summary>
    Dim confp As ConfiguracaoDeAcesso

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Button and column visibility comes from the arguments before the list is built. Every other
    ''' handler reads q and the callbacks stored here.
    ''' </summary>
    Public Sub PopulateForm(q As QQuestionario,
                            tiposRespostas As List(Of QTipoDeResposta),
                            onSave As Func(Of QQuestionario, QQuestionario),
                            perguntaTemRespostasAction As Func(Of QPergunta, Boolean),
                            Optional comImpressao As Boolean = True,
                            Optional perguntasDependentes As Boolean = False,
                            Optional showPreview As Boolean = True,
                            Optional configQuestionarioAction As System.Action = Nothing)

        Me.q = q
        Me.TiposRespostas = tiposRespostas
        ' The info-question button appears only when the allowed answer types include
        ' PerguntaInfo; a Nothing list hides it.
        btnAddPerguntaInfo.Visible = tiposRespostas IsNot Nothing AndAlso tiposRespostas.Any(Function(x) x = QTipoDeResposta.PerguntaInfo)
        Me.bntPreview.Visible = showPreview
        _configQuestionarioAction = configQuestionarioAction
        btnConfig.Visible = _configQuestionarioAction IsNot Nothing
        Me.OnSaveAction = onSave
        Me.CheckPerguntaTemRespostasAction = perguntaTemRespostasAction
        Me._comImpressao = comImpressao
        colImpressoes.Visible = comImpressao
        Me._comPerguntasDependentes = perguntasDependentes


        SetInfo()

        ' FillListView reads q.Seccoes, so a Nothing questionnaire only clears the rows.
        If q Is Nothing Then
            ClearListViewData()
        Else
            FillListView()
        End If

    End Sub


    Public Sub ClearListViewData()
        lvConfig.Items.Clear()
    End Sub

    Public Sub EscondePrevisualizar()
        Me.bntPreview.Visible = False
    End Sub

    ''' <summary>
    ''' Rebuilds every row, ordered by section Ordem and then question Ordem. Drag-and-drop
    ''' renumbering relies on this order. UpdateDragTargets has to come after the rows exist,
    ''' because it reads each row's Tag.
    ''' </summary>
    Public Sub FillListView()

        lvConfig.Items.Clear()

        For Each s In q.Seccoes.OrderBy(Function(m) m.Ordem)
            For Each p In s.Perguntas.OrderBy(Function(m) m.Ordem)
                AddItemToListView(p)
            Next
        Next

        UpdateDragTargets()

        ResizeLV()

    End Sub

    Private Sub ResizeLV()

        Dim w As Integer = lvConfig.Width
        ' The description column takes what is left. Example: a width of 900 and fixed columns
        ' totalling 400 leave 900 - 400 - 44 = 456, reduced further by the print column when it is
        ' shown.
        w = w - colCategoria.Width - colOpcoes.Width - colAtiva.Width - colObrigatoria.Width - colApagar.Width - 44 'o resto para a legenda
        If colImpressoes.Visible Then
            w = w - colImpressoes.Width
        End If

        colLegenda.Width = w

    End Sub

    ''' <summary>
    ''' Joins the Valor of at most the first ten options with commas. The counter starts at 1 and
    ''' the loop stops once it passes 10, so a list of 12 options shows options 1 to 10.
    ''' </summary>
    Private Function PretyListToString(l As List(Of QOpcaoResposta)) As String

        Dim lista As List(Of String) = New List(Of String)
        Dim count As Integer = 1
        For Each o In l

            If count > 10 Then
                Exit For
            End If

            lista.Add(o.Valor)
            count += 1
        Next

        Return String.Join(",", lista)

    End Function


    ''' <summary>
    ''' Turning off item style lets sub-items keep their own colours. Sub-items 0 and 2 are greyed,
    ''' so the row needs at least three sub-items.
    ''' </summary>
    Private Sub SetLvItemDisabled(ByRef lvItem As ListViewItem, tooltip As String)

        lvItem.UseItemStyleForSubItems = False

        lvItem.SubItems(0).ForeColor = Drawing.Color.Gray
        lvItem.SubItems(2).ForeColor = Drawing.Color.Gray
        lvItem.ToolTipText = tooltip

    End Sub

    Private Sub btnAddPergunta_Click(sender As Object, e As EventArgs) Handles btnAddPergunta.Click

        ShowNewPergunta(QTipoDeResposta.SimplesEscolha)

    End Sub

    ''' <summary>
    ''' The new question gets a fresh GUID as ID, which GetSeccao later uses to find its section.
    ''' </summary>
    Private Sub ShowNewPergunta(tipo As InovarDal.QuestionariosCommonObjects.QTipoDeResposta)

        If q Is Nothing Then
            Exit Sub
        End If

        Dim newP As QPergunta = New QPergunta
        newP.ID = Guid.NewGuid.ToString
        newP.TipoDeResposta = tipo

        ShowAddEditPergunta(newP, True)
    End Sub

    Private Sub ShowAddEditPergunta(p As QPergunta, isNew As Boolean)

        'não estou a ver a perguntas dos questionários com perguntas info como uma pergunta.
        If p.TipoDeResposta = QTipoDeResposta.PerguntaInfo Then
            ShowEditPerguntaInfo(p, isNew)
            Exit Sub
        End If

        Dim temRepostas As Boolean = False
        ' Only existing questions can already have answers, so the callback is asked only when
        ' isNew is False.
        If isNew = False Then
            temRepostas = CheckIfPerguntaTemRespostas(p)
        End If


        Dim MrBuilderSupremo As New QbuilderPerguntaDependente
        ' The dialog receives every section and calls AddUpdatePergunta with the edited question
        ' on confirmation, using the isNew value captured here.
        MrBuilderSupremo.PopulateForm(q.Seccoes, p, TiposRespostas, Sub(x) AddUpdatePergunta(x, isNew), isNew, temRepostas, _comImpressao, q, _comPerguntasDependentes)
        MrBuilderSupremo.ShowDialog()

    End Sub

    Private Sub ShowEditPerguntaInfo(p As QPergunta, isNew As Boolean)

        Dim MrBuilderSupremo As New QBuilderPerguntaInfo With {.OnConfirmAction = Sub(x) AddUpdatePergunta(x, isNew)}
        MrBuilderSupremo.PopulateForm(q.Seccoes, p, isNew)
        MrBuilderSupremo.ShowDialog()

    End Sub

    ''' <summary>
    ''' SetPergunta adds or replaces the question depending on the flag, then the questionnaire is
    ''' saved and the list rebuilt.
    ''' </summary>
    Private Sub AddUpdatePergunta(p As QPergunta, add As Boolean)

        Dim isNew As Boolean = add
        q.SetPergunta(p, isNew)
        SaveAndFillListView()

    End Sub

    ''' <summary>
    ''' Despite its name, this handles DoubleClick. Locked questions never open, and once confp is
    ''' set, editing needs Gravar.
    ''' </summary>
    Private Sub lvConfig_Click(sender As Object, e As EventArgs) Handles lvConfig.DoubleClick

        If lvConfig.SelectedItem IsNot Nothing Then
            Dim p As QPergunta = TryCast(lvConfig.SelectedItem.Tag, QPergunta)
            If p IsNot Nothing Then
                If Not p.Bloqueada Then
                    If confp Is Nothing OrElse confp.Gravar Then
                        ShowAddEditPergunta(p, False)
                    End If

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The sender is a button whose Tag is the row, and the row's Tag is the question. The warning
    ''' text is stronger when answers exist, and deletion runs only from the confirmation callback.
    ''' </summary>
    Private Sub DeletePergunta(sender As Object, e As EventArgs)

        Dim toDelete As QPergunta
        Dim litem As ListViewItem = TryCast((TryCast(sender, Button)).Tag, ListViewItem)
        toDelete = TryCast(litem.Tag, QPergunta)

        Dim msg As String = "Deseja apagar a pergunta selecionada?"

        If CheckIfPerguntaTemRespostas(toDelete) Then
            msg = "Esta pergunta já tem respostas associadas." & Environment.NewLine &
                  "Ao apagar a mesma, as respostas poderão ficar comprometidas." &
                  Environment.NewLine & Environment.NewLine &
                  "Deseja apagar?"
        End If


        MyMsg.YN(msg, Sub() OnDeletePergunta(toDelete))


    End Sub

    Private Sub OnDeletePergunta(p As QPergunta)

        ' The True argument is passed through to RemovePergunta, then the questionnaire is saved
        ' and the list rebuilt.
        q.RemovePergunta(p, True)
        SaveAndFillListView()

    End Sub

    ''' <summary>
    ''' In each checkbox handler, the checkbox Tag holds the question. The change is saved at once
    ''' without rebuilding the list.
    ''' </summary>
    Private Sub PerguntaActivoChanged(sender As Object, e As EventArgs)

        Dim cb As CheckBox = TryCast(sender, CheckBox)
        Dim p As QPergunta = TryCast(cb.Tag, QPergunta)
        p.Ativo = cb.Checked
        Save()

    End Sub

    Private Sub PerguntaVisivelImpressoesChanged(sender As Object, e As EventArgs)

        Dim cb As CheckBox = TryCast(sender, CheckBox)
        Dim p As QPergunta = TryCast(cb.Tag, QPergunta)
        p.DisponivelImpressoes = cb.Checked
        Save()

    End Sub

    Private Sub PerguntaObrigatoriaChanged(sender As Object, e As EventArgs)

        Dim cb As CheckBox = TryCast(sender, CheckBox)
        Dim p As QPergunta = TryCast(cb.Tag, QPergunta)
        p.RespostaObrigatoria = cb.Checked
        Save()

    End Sub


    ''' <summary>
    ''' Refilling after Save makes the rows point at the questions of the questionnaire the callback
    ''' returned.
    ''' </summary>
    Private Sub SaveAndFillListView()

        Save()
        FillListView()

    End Sub

    ''' <summary>
    ''' Without a save callback, changes stay only in the in-memory q.
    ''' </summary>
    Private Sub Save()
        If OnSaveAction IsNot Nothing Then
            q = OnSaveAction.Invoke(q)
        End If
    End Sub

    Private Sub lvConfig_DragDrop(sender As Object, e As DragEventArgs) Handles lvConfig.DragDrop


        ' Both the drop target and the dragged component are expected to be list rows carrying a
        ' QPergunta in their Tag.
        Dim targetC As Component = TryCast(e, DragDropEventArgs).ExplicitTarget
        Dim sourceC As Component = TryCast(e, DragDropEventArgs).Source

        Dim targetLi As ListViewItem = TryCast(targetC, ListViewItem)
        Dim sourceLi As ListViewItem = TryCast(sourceC, ListViewItem)


        Dim targetIdx As Integer = targetLi.Index
        Dim sourceIdx As Integer = sourceLi.Index

        'pergunta pode andar para cima ou para baixo
        Dim targetP As QPergunta = TryCast(targetLi.Tag, QPergunta)
        Dim sourceP As QPergunta = TryCast(sourceLi.Tag, QPergunta)

        ' Questions in the same section are renumbered in display order from the earlier of the
        ' two rows, starting at the lower of the two Ordem values. Example: dragging up onto Ordem 3
        ' makes the source 3 and the following items 4, 5, … until the section changes.
        Dim targetOrdemStartIndex As Integer = Math.Min(targetP.Ordem, sourceP.Ordem)
        sourceP.Ordem = targetOrdemStartIndex
        Dim targetOrdemIndex As Integer = targetOrdemStartIndex

        Dim targetSeccao As String = sourceP.Seccao

        'faz o drag and drop ao nivel visual
        MoveItem(lvConfig, sourceIdx, targetIdx)

        'a o alterar o ordem
        Dim nextIdx As Integer = Math.Min(sourceIdx, targetIdx)
        For i As Integer = nextIdx To lvConfig.Items.Count - 1

            Dim nextP As QPergunta
            nextP = TryCast(lvConfig.Items(i).Tag, QPergunta)

            'se estou a mover a pergunta dentro da mesma seccao
            If nextP.Seccao <> targetSeccao Then
                'acabaram de mudar seccao
                Exit For
            End If

            nextP.Ordem = targetOrdemIndex
            targetOrdemIndex = targetOrdemIndex + 1
        Next

        ' The rows were already reordered on screen, so only a save follows, with no rebuild.
        lvConfig.Update()

        Save()

    End Sub

    Private Sub UpdateDragTargets()


        ' Rows are grouped by their question's Seccao. Each row accepts drops only from rows of
        ' its own section, so dragging never moves a question across sections.
        Dim seccoes As Dictionary(Of String, List(Of Component)) = New Dictionary(Of String, List(Of Component))

        'criar um dicionario de seccoes como chave e dentro uma lista de listviewitems
        For Each item As ListViewItem In lvConfig.Items
            Dim p As QPergunta = TryCast(item.Tag, QPergunta)

            If Not seccoes.ContainsKey(p.Seccao) Then
                seccoes(p.Seccao) = New List(Of Component)
            End If
            seccoes(p.Seccao).Add(item)
        Next


        'em cada item procurar a lista na chave da config
        'converter para array e colocar em DragTargets
        For Each item As ListViewItem In lvConfig.Items

            item.AllowDrag = True
            item.AllowDrop = True

            ' Rows are recreated on every fill, so each new row gets its drop handler here.
            AddHandler item.DragDrop, AddressOf lvConfig_DragDrop

            Dim p As QPergunta = TryCast(item.Tag, QPergunta)
            item.DragTargets = seccoes(p.Seccao).ToArray

        Next


    End Sub

#Region "menu"


    ''' <summary>
    ''' Moves a question up by swapping Ordem with its neighbour in the same section, then saves and
    ''' rebuilds.
    ''' </summary>
    Private Sub MoveItemParaCima(c As QPergunta)

        Dim origem As Integer = c.Ordem
        Dim destino As Integer = c.Ordem - 1

        TrocarOrdemItens(c, origem, destino)

        SaveAndFillListView()

    End Sub

    ''' <summary>
    ''' Moves a question down by swapping Ordem with the next question in the same section, then
    ''' saves and rebuilds.
    ''' </summary>
    Private Sub MoveItemParaBaixo(c As QPergunta)

        Dim origem As Integer = c.Ordem
        Dim destino As Integer = c.Ordem + 1

        TrocarOrdemItens(c, origem, destino)

        SaveAndFillListView()

    End Sub

    ''' <summary>
    ''' Only adjacent swaps happen. Moving Ordem 1 up gives destino 0 and is ignored, and moving the
    ''' last question down is ignored too. Example: moving Ordem 3 up makes it 2 and the former 2
    ''' becomes 3.
    ''' </summary>
    Private Sub TrocarOrdemItens(pergunta As QPergunta, origem As Integer, destino As Integer)
        Dim seccao As InovarDal.QuestionariosCommonObjects.QSeccao = Me.GetSeccao(pergunta)

        Dim ultimaPergunta As Integer = seccao.Perguntas.Max(Function(x) x.Ordem)

        If Math.Abs(origem - destino) = 1 AndAlso origem <> 0 AndAlso destino <> 0 Then
            If origem >= ultimaPergunta AndAlso destino >= ultimaPergunta Then

            Else
                ' Both lists are built with ToList before any Ordem changes, so the second query
                ' does not pick up questions that were just renumbered.
                Dim pOrdemAlterar = seccao.Perguntas.Where(Function(x) x.Ordem = origem).ToList()
                Dim pOrdemAlterada = seccao.Perguntas.Where(Function(x) x.Ordem = destino).ToList()

                pOrdemAlterar.ForEach(Sub(o)
                                          o.Ordem = destino
                                      End Sub)
                pOrdemAlterada.ForEach(Sub(o)
                                           o.Ordem = origem
                                       End Sub)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each context-menu handler does nothing when no row is selected.
    ''' </summary>
    Private Sub miSubirSeccao_Click(sender As Object, e As EventArgs) Handles miSubirSeccao.Click

        If lvConfig.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim p As QPergunta = TryCast(lvConfig.SelectedItem.Tag, QPergunta)
        MoveCategoriaParaCima(p)

    End Sub

    Private Sub miDescerSeccao_Click(sender As Object, e As EventArgs) Handles miDescerSeccao.Click

        If lvConfig.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim p As QPergunta = TryCast(lvConfig.SelectedItem.Tag, QPergunta)
        MoveCategoriaParaBaixo(p)

    End Sub


    Private Sub miSubirLegenda_Click(sender As Object, e As EventArgs) Handles miSubirLegenda.Click

        If lvConfig.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim p As QPergunta = TryCast(lvConfig.SelectedItem.Tag, QPergunta)
        MoveItemParaCima(p)

    End Sub

    Private Sub miDescerLegenda_Click(sender As Object, e As EventArgs) Handles miDescerLegenda.Click

        If lvConfig.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim p As QPergunta = TryCast(lvConfig.SelectedItem.Tag, QPergunta)
        MoveItemParaBaixo(p)

    End Sub

    ''' <summary>
    ''' Swaps section Ordem with the section above. Example: section 3 up makes the former section 2
    ''' become 3. If no section has the lower number, this one still takes it.
    ''' </summary>
    Private Sub MoveCategoriaParaCima(c As QPergunta)

        Dim s As QSeccao = GetSeccao(c)
        If s.Ordem = 1 Then
            Exit Sub
        End If

        Dim myOrdem As Integer = s.Ordem
        Dim otherOrdem As Integer = myOrdem - 1


        Dim other As QSeccao = q.Seccoes.FirstOrDefault(Function(x) x.Ordem = otherOrdem)


        If other IsNot Nothing Then
            other.Ordem = myOrdem
        End If

        s.Ordem = otherOrdem

        SaveAndFillListView()


    End Sub


    Private Sub MoveCategoriaParaBaixo(c As QPergunta)

        ' The highest section Ordem marks the last section, which cannot move down.
        Dim maxOrdem As Integer = q.Seccoes.Max(Function(x) x.Ordem)

        Dim sec As QSeccao = GetSeccao(c)

        If sec.Ordem = maxOrdem Then
            Exit Sub
        End If

        Dim myOrdem As Integer = sec.Ordem
        Dim otherOrdem As Integer = myOrdem + 1


        Dim other As QSeccao = q.Seccoes.FirstOrDefault(Function(x) x.Ordem = otherOrdem)


        If other IsNot Nothing Then
            other.Ordem = myOrdem
        End If

        sec.Ordem = otherOrdem

        SaveAndFillListView()

    End Sub

#End Region

    ''' <summary>
    ''' Without a callback, every question counts as having no answers, so no warning is shown and
    ''' the dialog is told none exist.
    ''' </summary>
    Private Function CheckIfPerguntaTemRespostas(p As QPergunta) As Boolean

        If Me.CheckPerguntaTemRespostasAction IsNot Nothing Then
            Return Me.CheckPerguntaTemRespostasAction.Invoke(p)
        End If

        Return False

    End Function

    Private Function GetSeccao(p As QPergunta) As QSeccao

        ' Matches by question ID and returns Nothing when no section contains the question.
        Dim seccao As QSeccao = q.Seccoes.FirstOrDefault(Function(x) x.Perguntas.Any(Function(y) y.ID = p.ID))
        Return seccao

    End Function

    ''' <summary>
    ''' Opens a read-only viewer of the current in-memory questionnaire.
    ''' </summary>
    Private Sub bntPreview_Click(sender As Object, e As EventArgs) Handles bntPreview.Click


        If q Is Nothing Then
            Exit Sub
        End If
        Dim vi As New QJQuestionarioViewer
        vi.PopulateForm(q)
        vi.ShowDialog()


    End Sub

    ''' <summary>
    ''' Applies the access flags at once; the stored value also controls double-click editing.
    ''' </summary>
    Public Sub SetConfP(confp As ConfiguracaoDeAcesso)

        Me.confp = confp

        DefineAcesso()

    End Sub

    Private Sub DefineAcesso()

        btnAddPergunta.Visible = confp.Gravar

    End Sub

    Private Sub btnAddPerguntaInfo_Click(sender As Object, e As EventArgs) Handles btnAddPerguntaInfo.Click
        ShowNewPergunta(QTipoDeResposta.PerguntaInfo)
    End Sub


    Private Sub SetInfo()

        ' Kept in the panel Tag so a click can show it in a message box, and also set as its
        ' tooltip.
        Dim txtInfo As String = "Arraste uma pergunta para reposicioná-la dentro de uma secção. Clique com o botão direito do rato para mais opções." & Environment.NewLine &
                                "Duplo clique numa linha permite consultar/editar a pergunta."

        'colocar no ToolTip1 do form
        pnlInfo.Tag = txtInfo
        ToolTip1.SetToolTip(pnlInfo, txtInfo)

    End Sub

    ''' <summary>
    ''' Shows the text that SetInfo stored in the panel Tag.
    ''' </summary>
    Private Sub pnlInfo_Click(sender As Object, e As EventArgs) Handles pnlInfo.Click

        Dim p As Panel = sender
        If p.Tag IsNot Nothing Then
            MyMsg.W(p.Tag.ToString, "Informação")
        End If

    End Sub

    ''' <summary>
    ''' Despite its name, this handles btnConfig and runs the action given to PopulateForm.
    ''' </summary>
    Private Sub btnTitle_Click(sender As Object, e As EventArgs) Handles btnConfig.Click
        If _configQuestionarioAction IsNot Nothing Then
            _configQuestionarioAction.Invoke()
        End If
    End Sub

End Class
