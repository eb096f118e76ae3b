' Layout Relatorios.Alunos.Subreport_EB203: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Subreport that takes the EB205_PlanoTurma.Construtor data at construction. It then receives
    ''' a DataTable through AddSource and a list of EB203_FaltasPorMotivo.Coluna headers through
    ''' SetCabecalhoDaTabela. The table goes to Relatorios.Conteudo.AcrescentaDados, and the header
    ''' list goes to Recebe.
    ''' </summary>
    Public Class Subreport_EB203
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "Subreport_EB203"
            DocumentName = "Subreport_EB203"
        End Sub

        Public Sub New(dadosEB205 As Global.Relatorios.Alunos.EB205_PlanoTurma.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "dadosEB205", dadosEB205)
        End Sub

        Public Sub AddSource(dadosRepDisc As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dadosRepDisc", dadosRepDisc)
        End Sub

        Public Sub SetCabecalhoDaTabela(item1 As System.Collections.Generic.List(Of Global.Relatorios.Alunos.EB203_FaltasPorMotivo.Coluna))
            Global.Relatorios.Conteudo.Recebe(Me, "item1", item1)
        End Sub
    End Class

End Namespace
