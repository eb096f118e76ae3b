' Layout Relatorios.Alunos.Subreport_CriteriosAvaliacao: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport that receives the EB205_PlanoTurma.Construtor data and a title at construction.
    ''' SetToSubTabelaCriteriosAvaliacao then supplies a list of EB208_CriteriosAvaliacao.Dados rows
    ''' and a second string. All values are passed to Relatorios.Conteudo.Recebe by parameter name.
    ''' </summary>
    Public Class Subreport_CriteriosAvaliacao
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_CriteriosAvaliacao"
            DocumentName = "Subreport_CriteriosAvaliacao"
        End Sub

        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor, titulo As String)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
            Global.Relatorios.Conteudo.Recebe(Me, "titulo", titulo)
        End Sub

        ''' <summary>
        ''' The row list goes through Recebe under "dt", not through AcrescentaDados.
        ''' </summary>
        Public Sub SetToSubTabelaCriteriosAvaliacao(dt As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB208_CriteriosAvaliacao.Dados), valor2 As String)
            Global.Relatorios.Conteudo.Recebe(Me, "dt", dt)
            Global.Relatorios.Conteudo.Recebe(Me, "valor2", valor2)
        End Sub
    End Class

End Namespace
