' Layout Relatorios.Alunos.Subreport_EB113: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport that takes the EB205_PlanoTurma.Construtor data and a Boolean at construction.
    ''' SetToReport then supplies a list of EB113b.Formula rows, which is handed whole to
    ''' Relatorios.Conteudo.Recebe under the key "d".
    ''' </summary>
    Public Class Subreport_EB113
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_EB113"
            DocumentName = "Subreport_EB113"
        End Sub

        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, valor2 As Boolean)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub

        Public Sub SetToReport(d As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB113b.Formula))
            Global.Relatorios.Conteudo.Recebe(Me, "d", d)
        End Sub
    End Class

End Namespace
