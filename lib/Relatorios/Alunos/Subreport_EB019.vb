' Layout Relatorios.Alunos.Subreport_EB019: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport that takes its own Construtor, the EB205_PlanoTurma.Construtor data and a title at
    ''' construction. AddSource then supplies a list of EB019.Formula rows. Construction values
    ''' reach Relatorios.Conteudo.Recebe, and the rows go to AcrescentaDados.
    ''' </summary>
    Public Class Subreport_EB019
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_EB019"
            DocumentName = "Subreport_EB019"
        End Sub

        Public Sub New(cd As Global.Relatorios.Alunos.Subreport_EB019.Construtor, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, titulo As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cd", cd)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
        End Sub

        Public Sub AddSource(dadosReport As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB019.Formula))
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dadosReport", dadosReport)
        End Sub

        ''' <summary>
        ''' Nested, so callers write Subreport_EB019.Construtor. Representantes is not initialised
        ''' and stays Nothing until a list is assigned.
        ''' </summary>
        Public Class Construtor

            Public Property Delegado As Object
            Public Property DiretorTurma As Object
            Public Property Representantes As System.Collections.Generic.List(Of String)
            Public Property SubDelegado As Object
        End Class
    End Class

End Namespace
