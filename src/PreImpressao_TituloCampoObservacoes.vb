''' <summary>
''' Sets the heading of the observations field: OpcionalMethod prefills the box with the configured
''' footer title unless that setting is blank, and Print copies the box's current text into the
''' options.
''' </summary>
Public Class PreImpressao_TituloCampoObservacoes
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.TituloParaObservacoes = txtComent.Text
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        If Not String.IsNullOrWhiteSpace(ApplicationHelper.GetFromApplication.Config.TituloRodape) Then
            txtComent.Text = ApplicationHelper.GetFromApplication.Config.TituloRodape
        End If
    End Sub
End Class
