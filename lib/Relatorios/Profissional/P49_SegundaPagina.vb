' Layout Relatorios.Profissional.P49_SegundaPagina: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    ''' <summary>
    ''' Companion report to P49 that takes P49.Construtor under the same "constru" key and its own
    ''' row table under "_DT_Nota_Obs".
    ''' </summary>
    Public Class P49_SegundaPagina
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P49_SegundaPagina"
            DocumentName = "P49_SegundaPagina"
        End Sub

        Public Sub New(constru As Global.Relatorios.Profissional.P49.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constru", constru)
        End Sub

        Public Sub AddSource(_DT_Nota_Obs As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "_DT_Nota_Obs", _DT_Nota_Obs)
        End Sub
    End Class

End Namespace
