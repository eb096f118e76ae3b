Imports InovarMais.Core.Extensions
Imports InovarDal.QuestionariosCommonObjects

Partial Public Class QbuilderPerguntaDependentePerguntaOpcaoResposta

    ''' <summary>
    ''' Fills the question panel from p: the section and answer-type lists, the text, section, type,
    ''' required and print flags, and a copy of its answer options (edited here, saved by the
    ''' dialog). A question that already has answers keeps its answer type.
    ''' </summary>
    Public Sub PopulateForm(seccoes As List(Of QSeccao), p As QPergunta, tiposRespostas As List(Of QTipoDeResposta),
                            onConfirmAction As Action(Of QPergunta), isNew As Boolean, temRespostas As Boolean, comImpressoes As Boolean)
        Me.isNew = isNew
        Me.seccoes = seccoes
        Me.p = p
        Me.TiposResposta = tiposRespostas
        Me.OnConfirmAction = onConfirmAction
        Me.opcoesResposta = p.OpcoesDeResposta.DeepClone()

        FillCbxSeccoes()
        FillCbxTipoDeResposta()

        txtPergunta.Text = p.Texto
        cbxSeccao.SelectedItem = p.Seccao
        cbxTipoDeReposta.SelectedValue = p.TipoDeResposta
        cbxTipoDeReposta.Enabled = Not temRespostas
        cbRespostaObrigatoria.Checked = p.RespostaObrigatoria
        cbImpressao.Checked = p.DisponivelImpressoes
        cbImpressao.Visible = comImpressoes

        FillGrid()
    End Sub

End Class
