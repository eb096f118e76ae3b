' Layout Relatorios.Alunos.EB088: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB088
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB088"
            DocumentName = "EB088"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB088.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        Public Sub AddSource(formulas As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Sub SetCabecalhoDaTabela(cabecalho As Global.Relatorios.Alunos.EB088.CabecalhoMes)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        Public Class CabecalhoMes
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property DataDeXaY As String
            Public Property IDRelatorio As String
            Public Property MostraImagemRodape As Object
            Public Property Turma As String
        End Class

        Public Class Formula
        End Class
    End Class

End Namespace
