' Layout Relatorios.Alunos.CC01: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Report view with one header object and one untyped data source.
    ''' </summary>
    Public Class CC01
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "CC01"
            DocumentName = "CC01"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.CC01.Construtor)
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
        End Sub

        ''' <summary>
        ''' Object parameter, so any value, Nothing included, reaches AcrescentaDados under the key
        ''' "table".
        ''' </summary>
        Public Sub AddSource(table As Object)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "table", table)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property IDRelatorio As String
        End Class
    End Class

End Namespace
