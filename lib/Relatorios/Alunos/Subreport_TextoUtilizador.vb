' Layout Relatorios.Alunos.Subreport_TextoUtilizador: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Names the report and stores an orientation value and a header object through
    ''' Conteudo.Recebe. SetToReport then adds a name and a comment laid out as fields.
    ''' </summary>
    Public Class Subreport_TextoUtilizador
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_TextoUtilizador"
            DocumentName = "Subreport_TextoUtilizador"
        End Sub

        Public Sub New(landscape As Object, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "landscape", landscape)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
        End Sub

        ''' <summary>
        ''' Dados reaches MostraCampos, which always gives the text box "d.Nome" when Nome is not
        ''' Nothing. Comentario gives "d.Comentario" when it is a plain value, a table when it is a
        ''' collection, and nothing when it is Nothing.
        ''' </summary>
        Public Sub SetToReport(d As Global.Relatorios.Alunos.Subreport_TextoUtilizador.Dados)
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
        End Sub

        Public Class Dados

            Public Property Comentario As Object
            Public Property Nome As String

            Public Sub New()
            End Sub

            Public Sub New(nome As String, comentario As Object)
                Me.Nome = nome
                Me.Comentario = comentario
            End Sub
        End Class
    End Class

End Namespace
