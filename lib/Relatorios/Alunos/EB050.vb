' Layout Relatorios.Alunos.EB050: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report for layout EB050: New() sets Name and DocumentName, the other constructor passes a
    ''' Construtor with AnoLetivo and IDRelatorio to Conteudo.Recebe, and AddSource passes a
    ''' DataTable to Conteudo.AcrescentaDados under the key dT.
    ''' </summary>
    Public Class EB050
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB050"
            DocumentName = "EB050"
        End Sub

        Public Sub New(constructor As Global.Relatorios.Alunos.EB050.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "constructor", constructor)
        End Sub

        Public Sub AddSource(dT As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dT", dT)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
        End Class
    End Class

End Namespace
