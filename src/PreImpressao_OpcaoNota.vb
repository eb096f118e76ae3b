''' <summary>
''' Sets opcoes.ImprimirNotasInternas from the rbtInternas radio button when Print runs; BadDataOn
''' returns an empty list, so the panel reports no bad data.
''' </summary>
Public Class PreImpressao_OpcaoNota
    Implements ImPrePrintable

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ImprimirNotasInternas = rbtInternas.Checked
    End Sub

    Private Sub PreImpressao_PDF_DOC_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Preselecting rbtOficiais means Print yields False unless the user switches to
        ' rbtInternas.
        rbtOficiais.Checked = True
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
