Partial Public Class QbuilderPergunta

    ''' <summary>As in QbuilderPerguntaDependentePerguntaOpcaoResposta, a change of answer type changes nothing else on the form.</summary>
    Private Sub cbxTipoDeReposta_SelectedValueChanged(sender As Object, e As EventArgs)
    End Sub

End Class
