' Layout Relatorios.Alunos.EB087: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    Public Class EB087
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB087"
            DocumentName = "EB087"
        End Sub

        Public Sub New(construtor As Global.Relatorios.Alunos.EB087.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "construtor", construtor)
        End Sub

        Public Sub AddSource(formulas As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "formulas", formulas)
        End Sub

        Public Sub SetCabecalhoDaTabela(cabecalho As Global.Relatorios.Alunos.EB087.CabecalhoMes)
            Global.Relatorios.Conteudo.Recebe(Me, "cabecalho", cabecalho)
        End Sub

        Public Class CabecalhoMes

            Public Property setm As Object
        End Class

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
            Public Property isCEF As Boolean
            Public Property Turma As String
        End Class

        Public Class Formula
        End Class
    End Class

End Namespace
