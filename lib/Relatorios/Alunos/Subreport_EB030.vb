' Layout Relatorios.Alunos.Subreport_EB030: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport that takes a Boolean, the EB205_PlanoTurma.Construtor data and a title at
    ''' construction. It then receives rows through AddSource and a header through
    ''' SetCabecalhoDaTabela, both typed Object.
    ''' </summary>
    Public Class Subreport_EB030
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_EB030"
            DocumentName = "Subreport_EB030"
        End Sub

        Public Sub New(valor1 As Boolean, dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, titulo As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
        End Sub

        Public Sub AddSource(dadosReport As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dadosReport", dadosReport)
        End Sub

        ''' <summary>
        ''' Sends its value under "valor1", the same key the constructor uses for its Boolean, so
        ''' the report is given a second value under that key.
        ''' </summary>
        Public Sub SetCabecalhoDaTabela(valor1 As Object)
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub
    End Class

End Namespace
