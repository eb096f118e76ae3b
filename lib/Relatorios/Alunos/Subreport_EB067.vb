' Layout Relatorios.Alunos.Subreport_EB067: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport that takes the EB205_PlanoTurma.Construtor data and a title at construction.
    ''' SetToReport then supplies a report type, an isPreOrPri flag and the rows. tipoRelatorio and
    ''' dadosReport are typed Object, and all three go to Relatorios.Conteudo.Recebe in that order.
    ''' </summary>
    Public Class Subreport_EB067
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_EB067"
            DocumentName = "Subreport_EB067"
        End Sub

        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, titulo As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
        End Sub

        Public Sub SetToReport(tipoRelatorio As Object, isPreOrPri As Boolean, dadosReport As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "tipoRelatorio", tipoRelatorio)
            Global.Relatorios.Conteudo.Recebe(Me, "isPreOrPri", isPreOrPri)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosReport", dadosReport)
        End Sub
    End Class

End Namespace
