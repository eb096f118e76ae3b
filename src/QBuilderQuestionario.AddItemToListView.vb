Imports Gizmox.WebGUI.Forms
Imports InovarDal.QuestionariosCommonObjects

Partial Public Class QBuilderQuestionario

    ''' <summary>
    ''' One row per question: section, text, the first answer options, and the controls of the
    ''' Ativa, Obrigatória and Impressões columns and the delete button, each tagged with its question
    ''' (the button with its row). Locked questions show greyed; without Gravar access the controls are read-only.
    ''' </summary>
    Private Sub AddItemToListView(p As QPergunta)

        Dim lvItem As New ListViewItem()
        lvItem.Text = p.Seccao
        lvItem.Tag = p
        lvItem.SubItems.Add(p.Texto)
        lvItem.SubItems.Add(PretyListToString(p.OpcoesDeResposta))

        Dim podeGravar As Boolean = confp Is Nothing OrElse confp.Gravar

        Dim cbAtiva As New CheckBox With {.Checked = p.Ativo, .Tag = p, .Enabled = podeGravar}
        AddHandler cbAtiva.CheckedChanged, AddressOf PerguntaActivoChanged
        lvItem.SubItems.Add(cbAtiva)

        Dim cbObrigatoria As New CheckBox With {.Checked = p.RespostaObrigatoria, .Tag = p, .Enabled = podeGravar}
        AddHandler cbObrigatoria.CheckedChanged, AddressOf PerguntaObrigatoriaChanged
        lvItem.SubItems.Add(cbObrigatoria)

        Dim cbImpressoes As New CheckBox With {.Checked = p.DisponivelImpressoes, .Tag = p, .Enabled = podeGravar}
        AddHandler cbImpressoes.CheckedChanged, AddressOf PerguntaVisivelImpressoesChanged
        lvItem.SubItems.Add(cbImpressoes)

        Dim btApagar As New Button With {.Text = "X", .Tag = lvItem, .Enabled = podeGravar AndAlso Not p.Bloqueada}
        AddHandler btApagar.Click, AddressOf DeletePergunta
        lvItem.SubItems.Add(btApagar)

        If p.Bloqueada Then
            SetLvItemDisabled(lvItem, "Pergunta bloqueada")
        End If

        lvConfig.Items.Add(lvItem)

    End Sub

End Class
