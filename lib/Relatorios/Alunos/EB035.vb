' Layout Relatorios.Alunos.EB035: the report view and the data types its callers fill.

Namespace Relatorios.Alunos

    ''' <summary>
    ''' Telerik report for layout EB035: the parameterless constructor sets Name and DocumentName,
    ''' the other constructor passes a nested Construtor and a Boolean to Conteudo.Recebe, and
    ''' AddSource passes a DataTable to Conteudo.AcrescentaDados, each under a key equal to its
    ''' parameter name.
    ''' </summary>
    Public Class EB035
        Inherits Telerik.Reporting.Report

        Public Sub New()
            Name = "EB035"
            DocumentName = "EB035"
        End Sub

        Public Sub New(valor1 As Global.Relatorios.Alunos.EB035.Construtor, usesModuleComunicadoV3 As Boolean)
            ' Chaining to New() first means Name and DocumentName are already set before Me is
            ' handed on.
            Me.New()
            Global.Relatorios.Conteudo.Recebe(Me, "valor1", valor1)
            Global.Relatorios.Conteudo.Recebe(Me, "usesModuleComunicadoV3", usesModuleComunicadoV3)
        End Sub

        Public Sub AddSource(dtDadosRpt As System.Data.DataTable)
            Global.Relatorios.Conteudo.AcrescentaDados(Me, "dtDadosRpt", dtDadosRpt)
        End Sub

        Public Class Construtor

            Public Property AnoLetivo As String
            Public Property Escola As Object
            Public Property IDRelatorio As String
            Public Property NomeTurma As Object
            Public Property TotalFaltasPorTipo As String
        End Class
    End Class

End Namespace
