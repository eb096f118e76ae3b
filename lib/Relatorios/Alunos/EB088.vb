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

            Public Property Dia1 As Object
            Public Property Dia2 As Object
            Public Property Dia3 As Object
            Public Property Dia4 As Object
            Public Property Dia5 As Object
            Public Property Dia6 As Object
            Public Property Dia7 As Object
            Public Property Dia8 As Object
            Public Property Dia9 As Object
            Public Property Dia10 As Object
            Public Property Dia11 As Object
            Public Property Dia12 As Object
            Public Property Dia13 As Object
            Public Property Dia14 As Object
            Public Property Dia15 As Object
            Public Property Dia16 As Object
            Public Property Dia17 As Object
            Public Property Dia18 As Object
            Public Property Dia19 As Object
            Public Property Dia20 As Object
            Public Property Dia21 As Object
            Public Property Dia22 As Object
            Public Property Dia23 As Object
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
