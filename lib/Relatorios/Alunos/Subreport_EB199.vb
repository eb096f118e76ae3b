' Layout Relatorios.Alunos.Subreport_EB199: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport set up entirely by its constructor, with no method for adding data afterwards. The
    ''' EB205_PlanoTurma.Construtor data, two Object values named formula and obj1, a title and a
    ''' Boolean all go to Relatorios.Conteudo.Recebe.
    ''' </summary>
    Public Class Subreport_EB199
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_EB199"
            DocumentName = "Subreport_EB199"
        End Sub

        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, formula As Object, obj1 As Object, titulo As String, valor5 As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "formula", formula)
            Global.Relatorios.Conteudo.Recebe(Me, "obj1", obj1)
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
            Global.Relatorios.Conteudo.Recebe(Me, "valor5", valor5)
        End Sub
    End Class

End Namespace
