' Layout Relatorios.Alunos.SubIndice: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport built from a list value and the EB205_PlanoTurma.Construtor data, both passed to
    ''' Relatorios.Conteudo.Recebe. Each nested Indice pairs a bookmark id with the text shown for
    ''' it.
    ''' </summary>
    Public Class SubIndice
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "SubIndice"
            DocumentName = "SubIndice"
        End Sub

        Public Sub New(lsi As Object, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "lsi", lsi)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
        End Sub

        Public Class Indice

            Public Property BookmarkId As String
            Public Property Texto As String

            Public Sub New()
            End Sub

            ''' <summary>
            ''' VB is not case sensitive, so the parameter bookmarkId hides the property BookmarkId.
            ''' The Me. prefix is what makes each assignment reach the property.
            ''' </summary>
            Public Sub New(bookmarkId As String, texto As String)
                Me.BookmarkId = bookmarkId
                Me.Texto = texto
            End Sub
        End Class
    End Class

End Namespace
