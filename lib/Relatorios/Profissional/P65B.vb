' Layout Relatorios.Profissional.P65B: the report view and the data types its callers fill.

Namespace Relatorios.Profissional

    Public Class P65B
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "P65B"
            DocumentName = "P65B"
        End Sub

        Public Sub New(cons As Object)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "cons", cons)
        End Sub

        Public Sub AddSource(dT As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dT", dT)
        End Sub

        Public Class Construtor

            Public Property AnoInicioFim As String
            Public Property AnoLetivo As String
            Public Property Mes As String
            Public Property NomeCurso As String
            Public Property NomeMod As String
            Public Property NomeTurma As String
        End Class
    End Class

End Namespace
