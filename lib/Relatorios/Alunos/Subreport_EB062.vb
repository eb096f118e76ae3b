' Layout Relatorios.Alunos.Subreport_EB062: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport that takes an EB062.Construtor, the EB205_PlanoTurma.Construtor data and a title
    ''' at construction. AddSource then supplies a list of EB062.Formula rows. The constructor
    ''' values go to Relatorios.Conteudo.Recebe, and the rows go to AcrescentaDados.
    ''' </summary>
    Public Class Subreport_EB062
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_EB062"
            DocumentName = "Subreport_EB062"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB062.Construtor, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, titulo As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
        End Sub

        Public Sub AddSource(dadosReport As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB062.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dadosReport", dadosReport)
        End Sub
    End Class

End Namespace
